' Holds one egg room record of ten values and carries it between the byte buffer, the grid and
' back. CopyData fills or reads the structure through conv_buf in field order.
' ConvertDataFromStructureToDataTable fills a 5 by 3 grid of label, on and off columns, with
' temperatures in the shown unit. ValueValidation checks each edit and keeps a row's two points
' apart, and UpdateStruct converts the grid back with TempToTransmit. The row and column constants
' tie structure fields, grid cells and formats together, so a new row means changing
' SetRowsAndColsNum and all four methods.
Imports DalnoMex

''' <summary>
''' Egg room control table ("Egg Room" in the control menu; EggRoomSetPoint is its set point):
''' the on and off points of the five egg room outputs HK_EggRoom shows, heater, fan 1, fan 2,
''' cooling and humidifier. Written from its callers on the Platinum Pro egg room table (018) of
''' the same rows. Rows 0 to 3 are temperatures (TempToView/TempToTransmit), row 4 the humidifier
''' in percent. No file names its command number; it takes 174, after the 4.09's (171-173).
''' </summary>
Public Class EggRoom
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Column 0 holds the labels; ValueValidation treats any column other than ON_COL as the off
    ''' column.
    ''' </summary>
    Private Const ON_COL As Byte = 1
    Private Const OFF_COL As Byte = 2

    ''' <summary>
    ''' PrepareGridForDisplay loops HEATER_ROW To COOLING_ROW and ValueValidation tests row_num &lt;
    ''' HUMIDIFIER_ROW, so the temperature rows must stay contiguous and ahead of the humidifier.
    ''' </summary>
    Private Const HEATER_ROW As Byte = 0
    Private Const FAN1_ROW As Byte = 1
    Private Const FAN2_ROW As Byte = 2
    Private Const COOLING_ROW As Byte = 3
    Private Const HUMIDIFIER_ROW As Byte = 4

    Private Structure EggRoomStruct
        Dim HeaterOn As Single
        Dim HeaterOff As Single
        Dim Fan1On As Single
        Dim Fan1Off As Single
        Dim Fan2On As Single
        Dim Fan2Off As Single
        Dim CoolingOn As Single
        Dim CoolingOff As Single
        Dim HumidifierOn As Short
        Dim HumidifierOff As Short
    End Structure
    Private m_objStruct As EggRoomStruct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 174
        ' Len counts the fields' sizes: eight Singles at 4 bytes and two Shorts at 2 give 36, so
        ' adding or retyping a field changes the record size.
        m_intRecordSize = Len(m_objStruct)
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The calls follow the field order of the structure.
        Dim index As Integer = 1
        ' One sequence serves both directions, so reading and writing stay symmetric only while it
        ' matches the structure.
        Utilities.ElementConverterA(conv_buf, m_objStruct.HeaterOn, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.HeaterOff, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan1On, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan1Off, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan2On, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan2Off, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.CoolingOn, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.CoolingOff, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.HumidifierOn, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.HumidifierOff, data_direction, index)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        For i As Integer = HEATER_ROW To COOLING_ROW
            dg_display.CellFormat(i, ON_COL) = "{0:0.0}"
            dg_display.CellFormat(i, OFF_COL) = "{0:0.0}"
        Next
        ' The humidifier row shows whole percent, as its Short values hold no fraction.
        dg_display.CellFormat(HUMIDIFIER_ROW, ON_COL) = "{0:0}"
        dg_display.CellFormat(HUMIDIFIER_ROW, OFF_COL) = "{0:0}"
        dg_display.ColumnAlignment(ON_COL) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(OFF_COL) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds only labels, so it is locked; ValueValidation ignores it too.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Function")
        dg_display.TheDataGrid.Columns(ON_COL).HeaderText = Language("PP_ONN")
        dg_display.TheDataGrid.Columns(OFF_COL).HeaderText = Language("PP_OFF")
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 5
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(HEATER_ROW, 0) = Language("PP_Heat")
        dg_table(FAN1_ROW, 0) = Language("PP_Fan") & " 1"
        dg_table(FAN2_ROW, 0) = Language("PP_Fan") & " 2"
        dg_table(COOLING_ROW, 0) = Language("PP_Cooling")
        dg_table(HUMIDIFIER_ROW, 0) = Language("RelayCode_HUMIDIFIER")

        ' The humidifier values go to the grid unconverted, as whole percent.
        dg_table(HEATER_ROW, ON_COL) = TempToView(m_objStruct.HeaterOn, False)
        dg_table(FAN1_ROW, ON_COL) = TempToView(m_objStruct.Fan1On, False)
        dg_table(FAN2_ROW, ON_COL) = TempToView(m_objStruct.Fan2On, False)
        dg_table(COOLING_ROW, ON_COL) = TempToView(m_objStruct.CoolingOn, False)
        dg_table(HUMIDIFIER_ROW, ON_COL) = m_objStruct.HumidifierOn

        dg_table(HEATER_ROW, OFF_COL) = TempToView(m_objStruct.HeaterOff, False)
        dg_table(FAN1_ROW, OFF_COL) = TempToView(m_objStruct.Fan1Off, False)
        dg_table(FAN2_ROW, OFF_COL) = TempToView(m_objStruct.Fan2Off, False)
        dg_table(COOLING_ROW, OFF_COL) = TempToView(m_objStruct.CoolingOff, False)
        dg_table(HUMIDIFIER_ROW, OFF_COL) = m_objStruct.HumidifierOff

        ' ValueValidation puts back help_array's value on any rejected edit, so this runs once
        ' every cell holds the loaded value.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Reverses the fill; CShort on the humidifier cells throws for text that is not a number,
        ' so the cells must hold values ValueValidation accepted.
        m_objStruct.HeaterOn = TempToTransmit(CSng(dg_table(HEATER_ROW, ON_COL)))
        m_objStruct.Fan1On = TempToTransmit(CSng(dg_table(FAN1_ROW, ON_COL)))
        m_objStruct.Fan2On = TempToTransmit(CSng(dg_table(FAN2_ROW, ON_COL)))
        m_objStruct.CoolingOn = TempToTransmit(CSng(dg_table(COOLING_ROW, ON_COL)))
        m_objStruct.HumidifierOn = CShort(dg_table(HUMIDIFIER_ROW, ON_COL))

        m_objStruct.HeaterOff = TempToTransmit(CSng(dg_table(HEATER_ROW, OFF_COL)))
        m_objStruct.Fan1Off = TempToTransmit(CSng(dg_table(FAN1_ROW, OFF_COL)))
        m_objStruct.Fan2Off = TempToTransmit(CSng(dg_table(FAN2_ROW, OFF_COL)))
        m_objStruct.CoolingOff = TempToTransmit(CSng(dg_table(COOLING_ROW, OFF_COL)))
        m_objStruct.HumidifierOff = CShort(dg_table(HUMIDIFIER_ROW, OFF_COL))
    End Sub

    ''' <summary>
    ''' Temperatures lie within 0.2 to 50 (as EggRoomSetPoint's), the humidifier within 0 to 100.
    ''' The heater and the humidifier switch off above their on point, fans and cooling below it;
    ''' an edit pushes the other point of its row to keep that gap (0.2 degrees, 2 percent).
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object, max As Object, diff As Object
        Dim cell_value As Object = dg_table(row_num, col_num)
        Dim ON_value As Object, OFF_value As Object

        If col_num = 0 Then Exit Sub
        ' A failure puts back the last accepted value from help_array and leaves the row's other
        ' cell as it was.
        If Not CheckMinus(cell_value) Or Not IsNumeric(cell_value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If col_num = ON_COL Then
            ON_value = Val(cell_value)
            OFF_value = Val(dg_table(row_num, OFF_COL))
        Else
            OFF_value = Val(cell_value)
            ON_value = Val(dg_table(row_num, ON_COL))
        End If

        ' Temperature limits and the gap go through TempToView and DiffToView, so the checks work
        ' in the unit the grid shows.
        If row_num < HUMIDIFIER_ROW Then
            min = TempToView(0.2F, False)
            max = TempToView(50.0F, False)
            diff = Val(DiffToView(0.2F))
        Else
            min = 0
            max = 100
            diff = 2
        End If

        ' With a gap of 0.2 in the shown unit, heater ON set to 20 with OFF at 20.1 gives 20 + 0.2
        ' > 20.1, so OFF becomes 20.2. Humidifier OFF set to 50 with ON at 49 gives 50 - 2 < 49,
        ' so ON becomes 48.
        Select Case row_num
            Case HEATER_ROW, HUMIDIFIER_ROW
                If col_num = ON_COL Then
                    If ON_value + diff > OFF_value Then OFF_value = ON_value + diff
                Else
                    If OFF_value - diff < ON_value Then ON_value = OFF_value - diff
                End If
            ' Fans and cooling run the other way: ON set to 25 with OFF at 24.9 gives 25 - 0.2 <
            ' 24.9, so OFF becomes 24.8.
            Case Else
                If col_num = ON_COL Then
                    If ON_value - diff < OFF_value Then OFF_value = ON_value - diff
                Else
                    If OFF_value + diff > ON_value Then ON_value = OFF_value + diff
                End If
        End Select

        ' Both points are checked after the push, so heater ON 49.9 pushing OFF to 50.1, above 50,
        ' rejects the edit, and only the edited cell goes back.
        If Not CheckMinMaxValue(ON_value, min, max) Or Not CheckMinMaxValue(OFF_value, min, max) Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Only accepted pairs reach help_array, so it keeps the row's last valid on and off.
            help_array(row_num, ON_COL) = ON_value
            help_array(row_num, OFF_COL) = OFF_value
            dg_table(row_num, ON_COL) = ON_value
            dg_table(row_num, OFF_COL) = OFF_value
        End If
    End Sub

End Class
