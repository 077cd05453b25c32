''' <summary>
''' Holds only the active silo selection for command 112, reached through ActiveFeedBin, which reads
''' and writes feed.Active_Silo directly. CopyData serializes that single field, and only when
''' Table_Version is 6. The grid-related overrides have empty bodies, so this table adds no rows,
''' validation or write-back, and the value changes only through the property or CopyData.
''' </summary>
Public Class Sys_FeedInv
    Inherits SolnoLio.cTable
    Dim feed As Sys_FeedInv_Struct

    Public Sub New()
        Me.m_intTableCommandID = 112
        Me._ShowColumnsHeader = False
    End Sub
    Public Property ActiveFeedBin() As DalnoMex.ActiveFeedBin
        Get
            Return feed.Active_Silo
        End Get
        Set(ByVal value As DalnoMex.ActiveFeedBin)
            feed.Active_Silo = value
        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        DalnoMex.Utilities.ElementConverter(conv_buf, feed.Active_Silo, data_direction, 1, Me.IsBigEndian)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

End Class
