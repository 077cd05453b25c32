' Defines the radiant heater set point table (command ID 102, table name PB_Menu_S_8_8), whose
' only working behaviour is copying its four struct fields to or from the shared conv_buf. The
' grid overrides have no body, so these values are shown and edited through Sys_Temp_Curve, which
' writes m_structRadiantHeaters and calls CopyData(ToArray) before sending this table.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMexEx
Imports SolnoLio
Imports ZalviNo

Public Class Sys_RadiantHeaters : Inherits cTable
    Public m_structRadiantHeaters As Sys_RadiantHeaters_Struct

    Public Sub New()
        m_intTableCommandID = 102
        m_strTableName = "PB_Menu_S_8_8"
    End Sub


    ''' <summary>
    ''' Only table version 2 is handled; any other version leaves both conv_buf and the struct
    ''' untouched.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Me.Table_Version
            Case 2
                CopyDataVer2(data_direction)

        End Select
    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        '/////////////////////////////////////////////////
        Dim data_index As Integer
        '/////////////////////////////////////////////////
        data_index = 1
        ' The same data_index, starting at 1, goes to every call, so this order fixes the field
        ' layout; Dummy keeps its slot between Ignition_Rad_Time and Rad_Diff.
        ElementConverterA(conv_buf, m_structRadiantHeaters.Ignition_Rad_Time, data_direction, data_index)
        ElementConverterA(conv_buf, m_structRadiantHeaters.Dummy, data_direction, data_index)
        ElementConverterA(conv_buf, m_structRadiantHeaters.Rad_Diff, data_direction, data_index)
        ElementConverterA(conv_buf, m_structRadiantHeaters.High_Rad_Diff, data_direction, data_index)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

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
