' Edits two variable-speed fan settings, an off value and a day value, whose wire layout depends
' on Table_Version. Version 1 sends MV_Day as a byte, then a Dummy byte, then MV_Off. Version 2
' sends MV_Off, then MV_Day. Later versions send MV_Off, then MV_Day_New as 16 bits. Row 0 of the
' grid shows MV_Off through DiffToView and is stored back through DiffToTransmit. Row 1 shows
' whichever day field the version uses. Its allowed range is chosen by MemoryVersion rather than
' Table_Version.
Imports DalnoMex

Imports System.Runtime.InteropServices
Public Class Sys_STDVar_Speed
    Inherits cPlatinumProTable

#Region " Sys_SpeedFan_struct "

    Public m_objSetVarSpeedFan As SetVariableSpeedFans_Struct

    Public Structure SetVariableSpeedFans_Struct
        Public MV_Day As Byte
        Public MV_Day_New As UInt16
        ''' <summary>
        ''' Dummy exists only in the version 1 layout, where it sits between MV_Day and MV_Off.
        ''' </summary>
        Public Dummy As Byte
        Public MV_Off As Single
    End Structure

#End Region

    Public Sub New()
        m_intTableCommandID = 163
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
            ' Any version other than 1 or 2, including 0, uses the 16-bit day layout.
            Case Else
                CopyDataVer3(data_direction)
        End Select
    End Sub


    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim bit_num As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_objSetVarSpeedFan.MV_Day, data_direction, bit_num)
        Utilities.ElementConverterA(conv_buf, m_objSetVarSpeedFan.Dummy, data_direction, bit_num)
        Utilities.ElementConverterA(conv_buf, m_objSetVarSpeedFan.MV_Off, data_direction, bit_num)

    End Sub

    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim bit_num As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_objSetVarSpeedFan.MV_Off, data_direction, bit_num)
        Utilities.ElementConverterA(conv_buf, m_objSetVarSpeedFan.MV_Day, data_direction, bit_num)

    End Sub

    Public Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim bit_num As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_objSetVarSpeedFan.MV_Off, data_direction, bit_num)
        Utilities.ElementConverterA(conv_buf, m_objSetVarSpeedFan.MV_Day_New, data_direction, bit_num)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Row 0 is shown with one decimal and row 1 as a whole number.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0}"
        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 2
        m_intTableTotalColumns = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' The row 1 label follows the version: version 1 uses the MV_Day text, and every later
        ' version uses the MV_Day_New text.
        dg_table.item(0, 0) = Language("Sys_SpeedFan_struct.MV_Off")
        Select Case Table_Version
            Case 1
                dg_table.item(1, 0) = Language("Sys_SpeedFan_struct.MV_Day")
            Case Else
                dg_table.item(1, 0) = Language("Sys_SpeedFan_struct.MV_Day_New")
        End Select

        dg_table.item(0, 1) = DiffToView(m_objSetVarSpeedFan.MV_Off)
        dg_table.item(1, 1) = m_objSetVarSpeedFan.MV_Day
        Select Case Table_Version
            Case 1, 2
                dg_table.item(1, 1) = m_objSetVarSpeedFan.MV_Day
            Case Else
                ' The unsigned 16 bits are read back as signed, so stored 65529 (0xFFF9) displays
                ' as -7.
                dg_table.item(1, 1) = BitConverter.ToInt16(BitConverter.GetBytes(m_objSetVarSpeedFan.MV_Day_New), 0)
        End Select

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_objSetVarSpeedFan.MV_Off = DiffToTransmit(CSng(dg_display.Item(0, 1)))
        Select Case Table_Version
            Case 1, 2
                ' CByte throws for values outside 0 to 255.
                m_objSetVarSpeedFan.MV_Day = CByte(dg_display.Item(1, 1))
            Case Else
                ' Masking with &HFFFF keeps negative entries in UInt16 range: -7 becomes 65529,
                ' while 999 stays 999.
                m_objSetVarSpeedFan.MV_Day_New = CUShort(CInt(dg_display.Item(1, 1)) And &HFFFF)
        End Select

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min As Object = 0
        Dim max As Object = 0
        Dim ob_val = dg_table.item(row_num, col_num)
        Select Case row_num
            Case 0
                ' The range of -20 to 0 is given in transmit units and converted to view units, so
                ' the limits match what the grid shows.
                min = DiffToView(-20)
                max = DiffToView(0)
            Case 1
                ' With MemoryVersion 24 or later, row 1 accepts -7 to 999, matching the signed
                ' 16-bit handling; otherwise it accepts the byte range 0 to 255.
                If MemoryVersion >= 24 Then
                    min = -7
                    max = 999
                Else
                    min = 0
                    max = 255
                End If
        End Select

        ' There is no separate numeric pre-check here, so every non-range case depends on
        ' CheckMinMaxValue.
        If Not Utilities.CheckMinMaxValue(ob_val, min, max) Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min, max)
            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The accepted value is saved as the restore point for later rejected edits.
        help_array(row_num, col_num) = ob_val

    End Sub

End Class
