' Holds stir-fan settings in a nested structure and exchanges them with the base class's conv_buf
' through Utilities.ElementConverterA. CopyData checks Table_Version and hands off to
' CopyDataVer2, which passes the four fields in declaration order and then one padding byte. No
' properties wrap the struct, so callers use m_structSetStirFan directly, and the grid overrides
' add no handling.
Imports DalnoMex

Public Class Sys_StirFan
    Inherits cPlatinumProTable

    Sub New()
        m_intTableCommandID = 104
        m_strTableName = ""
        enable_send_to = True
    End Sub

    Structure Sys_StirFan_Struct
        Dim DelayTime As Short
        Dim Duration As Short
        Dim Output As Short
        Dim StopContFlag As Byte
    End Structure

    Public m_structSetStirFan As Sys_StirFan_Struct

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' For a Table_Version below 2, nothing is converted in either direction, and
        ' m_structSetStirFan keeps whatever it held.
        If Table_Version >= 2 Then
            CopyDataVer2(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer2(data_direction As DalnoMex.DataDirection)
        Dim ELEMENT_ARRAY_SIZE As Integer = 1
        ' This is a new local on each call, so it starts at 0, and any value it receives is
        ' dropped when the method returns. It only fills the slot after StopContFlag.
        Dim dummy0 As Byte
        Utilities.ElementConverterA(conv_buf, m_structSetStirFan.DelayTime, data_direction, ELEMENT_ARRAY_SIZE)
        Utilities.ElementConverterA(conv_buf, m_structSetStirFan.Duration, data_direction, ELEMENT_ARRAY_SIZE)
        Utilities.ElementConverterA(conv_buf, m_structSetStirFan.Output, data_direction, ELEMENT_ARRAY_SIZE)
        Utilities.ElementConverterA(conv_buf, m_structSetStirFan.StopContFlag, data_direction, ELEMENT_ARRAY_SIZE)
        Utilities.ElementConverterA(conv_buf, dummy0, data_direction, ELEMENT_ARRAY_SIZE)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

End Class
