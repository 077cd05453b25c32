Imports System.Linq
Imports SolnoLio
Imports DalnoMex

''' <summary>
''' Table for command 108. Four fields travel in the buffer, but only three appear in the grid.
''' Humidity_Below_heat is copied in and out and is never shown or edited.
''' </summary>
Public Class Sys_Humidity
    Inherits cTable
    ' the class holds the Sys_Humidity structure
    Friend hum As Sys_Humidity_struct
    ''' <summary>
    '''initiate object 4addr. 0X6C
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 108
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    ''' <summary>
    ''' this method handle copy data
    ''' call copy ata ver 1 method
    ''' </summary>
    ''' <param name="data_direction"></param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 1 has a layout. For any other version, the buffer and the structure are
        ' left as they are.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' this method handle the copy data 
    ''' from the control in half world
    ''' to the structure in full world and conversly
    ''' </summary>
    ''' <param name="data_direction"></param>
    ''' <remarks></remarks>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The four calls share bytes_cnt in this order. Humidity_Below_heat keeps its slot even
        ' though no row shows it, and dropping it would shift the heater differences.
        Dim bytes_cnt As Integer = 1

        Utilities.ElementConverter(conv_buf, hum.Humidity_Hyst, _
                                      data_direction, bytes_cnt, IsBigEndian)

        Utilities.ElementConverter(conv_buf, hum.Humidity_Below_heat, _
                                      data_direction, bytes_cnt, IsBigEndian)

        Utilities.ElementConverter(conv_buf, hum.Out_T_Heater_Diff, _
                                      data_direction, bytes_cnt, IsBigEndian)

        Utilities.ElementConverter(conv_buf, hum.Stop_Heater_Diff, _
                                      data_direction, bytes_cnt, IsBigEndian)
    End Sub

    ''' <summary>
    ''' this method initiate visible/invisible objects
    ''' initiate display format for data
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    '''  this method initiate visible/invisible objects
    ''' initiate display format for data
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        '-- Make sure numbers are shown in center
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        '-- Prevent user modification to text in column 0
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Rows 1 and 2 are differences shown with one decimal. Row 0 keeps the default format.
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"
        Return True
    End Function

    ''' <summary>
    ''' Thos method initiate rows and colums num for set point
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalColumns = 2

            '---FOR VERSION 1
            m_intTableTotalRows = 3
        End If
    End Sub

    ''' <summary>
    ''' convert data from structure to data tble
    ''' update help array values from data table
    ''' </summary>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' this method init set point title
    ''' init dhd table values
    ''' update help array
    ''' </summary>
    ''' <param name="dg_table">holds reference to data table</param>
    ''' <remarks></remarks>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        '-- VERSION 1
        For i = 1 To m_intTableTotalRows
            ' Rows 0 to 2 get the labels PPE_Set_Point20 to 22.
            dg_table(i - 1, 0) = Language("PPE_Set_Point" & (i + 19))
        Next
        dg_table(0, 1) = hum.Humidity_Hyst
        dg_table(1, 1) = DiffToView(hum.Out_T_Heater_Diff)
        dg_table(2, 1) = DiffToView(hum.Stop_Heater_Diff)
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' This method call update struct private method
    ''' </summary>
    ''' <param name="dg_table">holds datagrid data table reference</param>
    ''' <param name="dg_display">holds datagrid displaay reference</param>
    ''' <param name="AbortTransmit"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' This method init structure data from the table data
    ''' </summary>
    ''' <param name="dg_table">holds datagrid data table reference</param>
    ''' <param name="dg_display">holds datagrid displaay reference</param>
    ''' <remarks></remarks>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        ' Humidity_Below_heat is not written here, so the value read from the controller is sent
        ' back unchanged.
        hum.Humidity_Hyst = dg_table(0, 1)
        hum.Out_T_Heater_Diff = DiffToTransmit(dg_table(1, 1))
        hum.Stop_Heater_Diff = DiffToTransmit(dg_table(2, 1))

    End Sub

    ''' <summary>
    '''  this method call value validation private method
    ''' </summary>
    ''' <param name="row_num"></param>
    ''' <param name="col_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                             ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' this method handle value validation
    ''' </summary>
    ''' <param name="row_num"></param>
    ''' <param name="col_num"></param>
    ''' <param name="dg_table"></param>
    ''' <remarks></remarks>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim val As Object = dg_table(row_num, col_num)

        ' Empty or rejected entries revert to the last accepted value in help_array.
        If val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            If Not CheckMinus(val) Or Not IsNumeric(val) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                ' Row 0 is a raw value from 1 to 10. The bounds for rows 1 and 2 are stored-unit
                ' differences converted with DiffToView. Row 2 is the only row whose lower bound
                ' is negative (-5.5).
                Select Case row_num
                    Case 0
                        min = 1
                        max = 10
                    Case 1
                        min = DiffToView(0.0)
                        max = DiffToView(55.5)
                    Case 2
                        min = DiffToView(-5.5)
                        max = DiffToView(20.0)
                End Select

                If Not CheckMinMaxValue(val, min, max) Then
                    ShowMinMaxMsg(Language("PPE_Message3"), min, max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    ' Recording the accepted value makes it the one restored after a later
                    ' rejection.
                    help_array(row_num, col_num) = val
                End If

            End If
        End If
    End Sub


End Class
