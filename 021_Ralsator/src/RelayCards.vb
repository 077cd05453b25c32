''' <summary>
''' Keeps 16 relay card bytes for table command 74 with column headers shown. CopyData exchanges
''' them with conv_buf at positions 1 to 16 when Table_Version is 1, and the default indexer reads
''' them 1-based.
''' </summary>
Public Class RelayCards
    Inherits SolnoLio.cTable

    Private relay_cards(15) As Byte
    Public Sub New()
        m_intTableCommandID = 74
        Me._ShowColumnsHeader = True
    End Sub
    Default Public ReadOnly Property RelayCard(ByVal index As Integer) As Byte
        Get
            ' Valid indexes are 1 to 16, read one lower, so RelayCard(16) returns relay_cards(15);
            ' 0 or 17 shows a message box and returns 0.
            If ((index > 0) And (index < 17)) Then
                Return relay_cards(index - 1)
            Else
                MessageBox.Show("No relay card " & index)
                Return 0
            End If
        End Get
    End Property


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Any other version leaves the array as it was.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer

        For i = 0 To 15
            ' The buffer position is i + 1, which matches the indexer's 1-based numbering.
            DalnoMex.Utilities.ElementConverter(conv_buf, relay_cards(i), data_direction, i + 1)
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
