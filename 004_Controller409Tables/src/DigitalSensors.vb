' Holds the digital-input function table as nine raw bytes and shows eight of them as a two-column
' grid of input number and function. CopyData moves all nine bytes to or from conv_buf at
' positions 1 to 9. Grid rows 0 to 7 map to elements 1 to 8, so element 0 travels with the buffer
' but is never shown or edited. ConvertDataFromStructureToDataTable and UpdateStruct translate
' between stored codes and the chosen combo cell.
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities
Imports Controller_407_Tables
Public Class DigitalSensors
    Inherits cPlatinumTable

    Const ARRAY_SIZE As Short = 9

    Protected digital_sensors(ARRAY_SIZE - 1) As Byte

    Sub New()
        m_intTableCommandID = 52
        _ShowColumnsHeader = True
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Integer
        For i = 0 To (ARRAY_SIZE - 1)
            ElementConverter(conv_buf, digital_sensors(i), data_direction, i + 1)
        Next i
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter


        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_In").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_in_fun").ToString

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

        Dim row As Integer
        Dim enum_dig_code As DigitalSensorsCodes
        For row = 0 To (m_intTableTotalRows - 1)
            ' Steps through every integer from None to the largest DigitalSensorsCodes value. A
            ' number with no named member gets a key built from its digits.
            For enum_dig_code = DigitalSensorsCodes.None To [Enum].GetValues(GetType(DigitalSensorsCodes)).Cast(Of DigitalSensorsCodes).Max

                dg_display.ComboCellList(row, 1) = Language.Item("DigitalSensorsCodes_" & enum_dig_code.ToString)

            Next
        Next

        Return True

    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer

        For i = 0 To (m_intTableTotalRows - 1)
            dg_table.AddData(i + 1, i, 0)
            Dim sens As DigitalSensorsCodes = CType(digital_sensors(i + 1), DigitalSensorsCodes)
            dg_table.AddData(Language.Item("DigitalSensorsCodes_" & sens.ToString), i, 1)
        Next i

    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 8
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        For i = 0 To (m_intTableTotalRows - 1)
            digital_sensors(i + 1) = dg_display.Item(i, 1)
        Next i

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

    ''' <summary>
    ''' Returns all nine bytes, element 0 included, as decimal strings. Because it Shadows, a call
    ''' through a cPlatinumTable reference reaches the base ToArray instead.
    ''' </summary>
    Public Shadows Function ToArray() As String()
        Dim result_array(ARRAY_SIZE - 1) As String

        For i As Integer = 0 To (ARRAY_SIZE - 1)
            result_array(i) = digital_sensors(i)
        Next
        Return result_array
    End Function

End Class
