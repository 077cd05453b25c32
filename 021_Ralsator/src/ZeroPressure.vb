''' <summary>
''' Holds one Single zero pressure value for table command 14 and sets m_strTableName. CopyData
''' exchanges the value with conv_buf through ElementConverter only when table_version is 1.
''' </summary>
Public Class ZeroPressure
    Inherits SolnoLio.cTable

    Private zero_press As Single

    Public ReadOnly Property Zero_Pressure As Single
        Get
            Return zero_press
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.m_intTableCommandID = 14
        Me.m_strTableName = "TableName_ZeroPressure"
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' Other versions copy nothing, so Zero_Pressure keeps its last value, which is 0 before
        ' any copy.
        If table_version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)

        DalnoMex.Utilities.ElementConverter(conv_buf, zero_press, data_direction, 1)
    End Sub

    ''' <summary>
    ''' Returns True without preparing anything; the remaining grid overrides are empty.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub


    Public Overrides Sub ValueValidation(col_num As Integer, row_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub
End Class
