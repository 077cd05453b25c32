''' <summary>
''' Holds one signed 16-bit value, exposed as Item, for table command 77. CopyData passes it and
''' conv_buf to ElementConverter only when table_version is 1, and the grid overrides do nothing
''' except PrepareGridForDisplay returning True.
''' </summary>
Public Class MinuteRunTime
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Int16 is signed, unlike the UInt16 in DayRunTime, so the range is -32768 to 32767.
    ''' </summary>
    Private minute_run_time As Int16

    Public ReadOnly Property Item As Int16
        Get
            Return minute_run_time
        End Get
    End Property


    Public Sub New()
        MyBase.new()
        Me.m_intTableCommandID = 77

    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' For any other version nothing is copied, and Item keeps its old value.
        If table_version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)

        DalnoMex.Utilities.ElementConverter(conv_buf, minute_run_time, data_direction, 1)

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
