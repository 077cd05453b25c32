' Shows a water calibration table of six values as a read-only two-column grid of labels and
' values, for table version 5 only. CopyData moves the six fields of water_calib between conv_buf
' and the structure, in either direction. ConvertDataFromStructureToDataTable then copies those
' fields into the grid with their language labels. PrepareGridForDisplay and SetRowsAndColsNum set
' the grid's size, alignment and number format. For any other version each method leaves its data
' unchanged.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports DalnoMex
Imports SolnoLio.cTable.EditOptions

Public Class WaterCalibration
    Inherits SolnoLio.cTable

    Private water_calib As WaterCalibration_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 48
        _ShowColumnsHeader = False
    End Sub

    'Fill conv_buf and send to byte_converter (0----4)
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Only the version 5 layout is handled; for other versions conv_buf and water_calib are
        ' left untouched.
        If Table_Version = 5 Then
            CopyDataVer5(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer5(ByVal data_direction As DalnoMex.DataDirection)
        Dim byte_ptr As Integer
        byte_ptr = 1

        ' The order of these calls is the buffer layout, starting at byte_ptr 1, so reordering
        ' them changes which bytes each field maps to in both directions.
        ElementConverterA(conv_buf, water_calib.Cool, data_direction, byte_ptr)
        ElementConverterA(conv_buf, water_calib.Water_1, data_direction, byte_ptr)
        ElementConverterA(conv_buf, water_calib.Water_2, data_direction, byte_ptr)
        ElementConverterA(conv_buf, water_calib.Water_3, data_direction, byte_ptr)
        ElementConverterA(conv_buf, water_calib.Water_4, data_direction, byte_ptr)
        ElementConverterA(conv_buf, water_calib.Fogger, data_direction, byte_ptr)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        ' For other versions the function ends without a Return, so VB gives it the default value
        ' False.
        If Table_Version = 5 Then
            Return DisplayDataGridVer5(dg_display)
        Else
        End If

    End Function
    Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Column 1 of every row shows three decimals, so for example 1.5 appears as "1.500".
        dg_display.CellFormat(0, 1) = "{0:0.000}"
        dg_display.CellFormat(1, 1) = "{0:0.000}"
        dg_display.CellFormat(2, 1) = "{0:0.000}"
        dg_display.CellFormat(3, 1) = "{0:0.000}"
        dg_display.CellFormat(4, 1) = "{0:0.000}"
        dg_display.CellFormat(5, 1) = "{0:0.000}"


        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 5 Then
            ' Six rows, one per field, and two columns for label and value.
            m_intTableTotalRows = 6
            m_intTableTotalColumns = 2
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 5 Then
            UpdateDataGridVer5(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)

        ' The label key suffixes do not follow row order, so each label must stay paired with the
        ' value set in the same row below.
        dg_table(0, 0) = Language("PP_service_Water_Com0")
        dg_table(1, 0) = Language("PP_service_Water_Com1")
        dg_table(2, 0) = Language("PP_service_Water_Com4")
        dg_table(3, 0) = Language("PP_service_Water_Com5")
        dg_table(4, 0) = Language("PP_service_Water_Com2")
        dg_table(5, 0) = Language("PP_service_Water_Com3")

        ' The grid lists the four water values before Cool, although CopyDataVer5 reads and writes
        ' Cool first.
        dg_table(0, 1) = water_calib.Water_1
        dg_table(1, 1) = water_calib.Water_2
        dg_table(2, 1) = water_calib.Water_3
        dg_table(3, 1) = water_calib.Water_4
        dg_table(4, 1) = water_calib.Cool
        dg_table(5, 1) = water_calib.Fogger

        Call UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 5 Then
        End If
    End Sub

End Class
