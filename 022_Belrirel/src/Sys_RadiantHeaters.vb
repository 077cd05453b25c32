' Holds the radiant-heater settings in rad and converts them to and from conv_buf for table
' command &H67. It has no grid of its own: Sys_Temp_Curve shows and edits these fields, then calls
' CopyData and TransmitData on this object before sending its own table.
Imports DalnoMex.Utilities
Imports DalnoMex

Public Class Sys_RadiantHeaters
    Inherits SolnoLio.cTable

    Friend rad As Sys_RadiantHeaters_Struct

    Sub New()
        MyBase.New()
        m_intTableCommandID = &H67
        m_strTableName = "PB_Menu_S_8_8"
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Only table version 1 has a layout; for any other version no field is converted.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        Dim len As Integer

        'Time
        len = 1
        ' len is set to 1 once and reused for all four fields. Dummy is converted as well, so it
        ' keeps its slot between Ignition_Rad_Time and Rad_Diff.
        ElementConverter(conv_buf, rad.Ignition_Rad_Time, data_direction, len, IsBigEndian)
        'Dummy
        ElementConverter(conv_buf, rad.Dummy, data_direction, len, IsBigEndian)

        'Rad_Diff
        ElementConverter(conv_buf, rad.Rad_Diff, data_direction, len, IsBigEndian)

        'High_Rad_Diff
        ElementConverter(conv_buf, rad.High_Rad_Diff, data_direction, len, IsBigEndian)
    End Sub

    ''' <summary>
    ''' These grid overrides are empty because rad is shown and validated as rows 10 to 12 of
    ''' Sys_Temp_Curve.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As datagridTable)

    End Sub

End Class
