' Holds two controller settings, a maximum fan analog output and a fan boost time, and moves them
' between a byte buffer, a two-column grid and back. CopyData packs or unpacks the fields
' according to Table_Version. SetRowsAndColsNum, PrepareGridForDisplay and
' ConvertDataFromStructureToDataTable build one grid row for version 1 and two rows for version 2
' or higher. Edits are range-checked by ValueValidation, and UpdateStruct copies the accepted
' cells back into the fields.
Imports DalnoMex

Imports System.Windows.Forms
Imports ControllerConfiguration
Imports DalnoMex.Utilities
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing


Public Class Sys_AnalogOutput
    Inherits cPlatinumProTable


    ''' <summary>
    ''' Shown in row 0 with one decimal and accepted from 0 to 10.
    ''' </summary>
    Dim AnalogOutput As Single
    ''' <summary>
    ''' Only used when Table_Version is 2 or higher, where it occupies row 1 and also accepts 0 to
    ''' 10.
    ''' </summary>
    Dim FanBoostTime As Byte


#Region " CopyData "
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim unused_byte As Byte
        Dim unused_short As Short
        ' The same locIndex is passed to every converter call, so the call order below is the
        ' field order in conv_buf.
        Dim locIndex As Integer = 1

        ' Version 1 carries only AnalogOutput; any other version adds FanBoostTime, then a byte
        ' and a short.
        Select Case Table_Version
            Case 1
                ElementConverterA(conv_buf, AnalogOutput, data_direction, locIndex)
            Case Else
                ElementConverterA(conv_buf, AnalogOutput, data_direction, locIndex)
                ElementConverterA(conv_buf, FanBoostTime, data_direction, locIndex)
                ' These two fields go through locals, so values read are discarded and values
                ' written are the locals' zero defaults.
                ElementConverterA(conv_buf, unused_byte, data_direction, locIndex)
                ElementConverterA(conv_buf, unused_short, data_direction, locIndex)
        End Select

    End Sub
#End Region

#Region " PrepareGridForDisplay "

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft  'Parameters Col
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter   'Value Col

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' The format applies to row 0, column 1, so an output of 7 displays as "7.0".
        dg_display.CellFormat(0, 1) = "{0:0.0}"

        If (Table_Version >= 2) Then
            dg_display.CellFormat(1, 1) = "{0:0}"
        End If

        Return True
    End Function
#End Region

#Region " SetRowsAndColsNum "

    Public Overrides Sub SetRowsAndColsNum()
        If (Table_Version >= 2) Then
            ' The row count must match the rows filled in ConvertDataFromStructureToDataTable and
            ' read back in UpdateStruct.
            m_intTableTotalRows = 2
        Else
            m_intTableTotalRows = 1
        End If

        m_intTableTotalColumns = 2
    End Sub
#End Region

#Region " ConvertDataFromStructureToDataTable "
    'Populating the grid with the information

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        dg_table(0, 0) = Language("Sys_AnalogOutPut.Max_Fan")
        dg_table.AddData(AnalogOutput, 0, 1)

        If (Table_Version >= 2) Then
            dg_table(1, 0) = Language("Sys_AnalogOutPut.FanBoost")
            dg_table.AddData(FanBoostTime, 1, 1)
        End If

        ' ValueValidation later restores rejected or cleared cells from help_array.
        UpdateHelpArray(dg_table)

    End Sub

#End Region

#Region " UpdateStruct "
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        AnalogOutput = dg_table(0, 1)

        If (Table_Version >= 2) Then
            FanBoostTime = dg_table(1, 1)
        End If

    End Sub
#End Region

#Region " ValueValidation "
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim obj_value As Object = dg_table(row_num, col_num)


        ' A cleared cell reverts to its last accepted value without any range check.
        If (obj_value.ToString = "") Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        Select Case row_num

            ' For example, an entry of 12 fails CheckMinMaxValue, the message shows 0 and 10, and
            ' the cell reverts.
            Case 0
                min_value = 0
                max_value = 10

            Case 1  'Fan Boost
                min_value = 0
                max_value = 10

        End Select

        'CheckMinMaxValue
        If (CheckMinMaxValue(obj_value, min_value, max_value) = False) Then
            ShowMinMaxMsg(CStr(Language("PP_Message5")), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' An accepted value becomes the new fallback for later rejected or empty entries.
            help_array(row_num, col_num) = obj_value
        End If

    End Sub
#End Region


End Class
