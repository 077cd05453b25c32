' Holds one pressure-control table in three record layouts, picked by Table_Version (1, 2, or
' anything else treated as 3). Values travel from the communication buffer into the matching
' structure through CopyData, then into a two-column grid through
' ConvertDataFromStructureToDataTable, with labels in column 0 and converted values in column 1.
' Edits are checked cell by cell in ValueValidation against help_array, then written back into the
' structure by UpdateStruct and copied out to the buffer by CopyData. SetRowsAndColsNum must run
' before the grid is filled, because the label loops read m_intTableTotalRows.
Imports DalnoMex

Public Class ControlPressure
    Inherits SolnoLio.cAC2000Table

    ''' <summary>
    ''' Version 1 record. The order in which CopyDataVer1 visits its fields, not the declaration
    ''' order, fixes where each value sits in conv_buf.
    ''' </summary>
    Private m_structPressure As Preesure
    ''' <summary>
    ''' Three byte delays come first, then five Short pressure values, then two Single temperature
    ''' offsets. In the grid, open, close and delay are rows 6, 7 and 8, and hys is row 9.
    ''' </summary>
    Public Structure Preesure
        Dim open As Byte
        Dim close As Byte
        Dim delay As Byte
        Dim min As Short
        Dim max As Short
        Dim alarm_lo As Short
        Dim alarm_hi As Short
        Dim hys As Short
        Dim t_winter As Single
        Dim t_summer As Single
    End Structure

    ''' <summary>
    ''' Version 2 record. It drops the three delay bytes and keeps Short pressures, so its grid has
    ''' seven rows with hys moved up to row 6.
    ''' </summary>
    Private m_structPressure_Ver2 As Preesure_Ver2
    Public Structure Preesure_Ver2
        Dim min As Short
        Dim max As Short
        Dim alarm_lo As Short
        Dim alarm_hi As Short
        Dim hys As Short
        Dim t_winter As Single
        Dim t_summer As Single
    End Structure

    ''' <summary>
    ''' Version 3 record. It has the same seven values and grid rows as version 2, but the five
    ''' pressure values are Byte instead of Short.
    ''' </summary>
    Private m_structPressure_Ver3 As Preesure_Ver3
    Public Structure Preesure_Ver3
        Dim min As Byte
        Dim max As Byte
        Dim alarm_lo As Byte
        Dim alarm_hi As Byte
        Dim hys As Byte
        Dim t_winter As Single
        Dim t_summer As Single
    End Structure


    ''' <summary>
    ''' Sets the table identity for the base class. This is the same for every version, since the
    ''' version is only read later from Table_Version.
    ''' </summary>
    Sub New()
        '' Self table id
        MyBase.m_intTableCommandID = Tablesi.Control_Pressure

        '' Self Table Name - Deafult table name
        MyBase.m_strTableName = "Pressure"


        MyBase.enable_send_to = True

    End Sub


    ''' <summary>
    ''' Table_Version 1 and 2 get their own layouts. Every other value, including 0 or anything
    ''' above 3, falls through to the version 3 layout.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        Select Case MyBase.Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case 2
                CopyDataVer2(data_direction)
            Case Else
                CopyDataVer3(data_direction)
        End Select

    End Sub


    ''' <summary>
    ''' The same calls both read and write. data_direction decides whether each field is filled from
    ''' conv_buf or copied into it, and ptr starts at index 1 for every version. Reordering these
    ''' calls changes the buffer layout the controller expects.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim ptr As Integer = 1

        '' Copy structure values to the communication buffer and vice versa
        Utilities.ElementConverter(conv_buf, m_structPressure.open, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure.close, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure.delay, data_direction, ptr, MyBase.IsBigEndian)

        ' The Short pressure fields follow directly after the three delay bytes, in the order max,
        ' min, alarm_lo, alarm_hi, hys. This is not the order of the grid rows.
        Utilities.ElementConverter(conv_buf, m_structPressure.min, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure.max, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure.alarm_lo, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure.alarm_hi, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure.hys, data_direction, ptr, MyBase.IsBigEndian)

        ' The two temperature offsets come last in every version's buffer layout.
        Utilities.ElementConverter(conv_buf, m_structPressure.t_winter, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure.t_summer, data_direction, ptr, MyBase.IsBigEndian)

    End Sub
    ''' <summary>
    ''' Identical to version 1 except that the three leading delay bytes are absent, so min now
    ''' starts the buffer at ptr 1.
    ''' </summary>
    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim ptr As Integer = 1

        '' Copy structure values to the communication buffer and vice versa
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver2.min, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver2.max, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver2.alarm_lo, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver2.alarm_hi, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver2.hys, data_direction, ptr, MyBase.IsBigEndian)

        Utilities.ElementConverter(conv_buf, m_structPressure_Ver2.t_winter, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver2.t_summer, data_direction, ptr, MyBase.IsBigEndian)
    End Sub
    ''' <summary>
    ''' Same field order as version 2, but the five pressure fields are Byte, so each takes the Byte
    ''' form of ElementConverter.
    ''' </summary>
    Private Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        Dim ptr As Integer = 1

        Utilities.ElementConverter(conv_buf, m_structPressure_Ver3.min, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver3.max, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver3.alarm_lo, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver3.alarm_hi, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver3.hys, data_direction, ptr, MyBase.IsBigEndian)

        Utilities.ElementConverter(conv_buf, m_structPressure_Ver3.t_winter, data_direction, ptr, MyBase.IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structPressure_Ver3.t_summer, data_direction, ptr, MyBase.IsBigEndian)
    End Sub

    ''' <summary>
    ''' Only version 1 needs its own formatting, because of its ten rows. Versions 2 and 3 share one
    ''' seven-row layout, so both take DisplayDataGridVer2.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Select Case MyBase.Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
        End Select

        Return DisplayDataGridVer2(dg_display)
    End Function

    ''' <summary>
    ''' Column 0 holds the read-only row labels and column 1 the editable values. CellFormat(row, 1)
    ''' sets the number format for each value cell. The pressure rows 1, 3, 4, 5 and 9 depend on
    ''' PressureUnit: units 0, 1 and 3 show two decimals, unit 2 whole numbers, and unit 4 one
    ''' decimal. For example, 12.7 under unit 4 shows as 12.7, and 124 under unit 2 shows as 124.
    ''' Any other unit value leaves these five cells without a format set here.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Ac2_Config_Col2").ToString
        'Priasure Unit
        Select Case MyBase.PressureUnit
            Case 0, 1
                dg_display.CellFormat(1, 1) = "{0:0.00}"
                dg_display.CellFormat(3, 1) = "{0:0.00}"
                dg_display.CellFormat(4, 1) = "{0:0.00}"
                dg_display.CellFormat(5, 1) = "{0:0.00}"
                dg_display.CellFormat(9, 1) = "{0:0.00}"
            Case 2
                dg_display.CellFormat(1, 1) = "{0:0}"
                dg_display.CellFormat(3, 1) = "{0:0}"
                dg_display.CellFormat(4, 1) = "{0:0}"
                dg_display.CellFormat(5, 1) = "{0:0}"
                dg_display.CellFormat(9, 1) = "{0:0}"
            Case 3
                dg_display.CellFormat(1, 1) = "{0:0.00}"
                dg_display.CellFormat(3, 1) = "{0:0.00}"
                dg_display.CellFormat(4, 1) = "{0:0.00}"
                dg_display.CellFormat(5, 1) = "{0:0.00}"
                dg_display.CellFormat(9, 1) = "{0:0.00}"
            Case 4
                dg_display.CellFormat(1, 1) = "{0:0.0}"
                dg_display.CellFormat(3, 1) = "{0:0.0}"
                dg_display.CellFormat(4, 1) = "{0:0.0}"
                dg_display.CellFormat(5, 1) = "{0:0.0}"
                dg_display.CellFormat(9, 1) = "{0:0.0}"

        End Select

        ' The temperature offset rows 0 and 2 always show one decimal. The three delay rows 6 to 8
        ' are whole numbers, whatever the pressure unit.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"
        dg_display.CellFormat(6, 1) = "{0:0}"
        dg_display.CellFormat(7, 1) = "{0:0}"
        dg_display.CellFormat(8, 1) = "{0:0}"

        Return True
    End Function
    ''' <summary>
    ''' Same unit rules as version 1, but the hysteresis pressure is in row 6 instead of row 9. No
    ''' delay rows exist, so only rows 0 and 2 get the fixed temperature format.
    ''' </summary>
    Private Function DisplayDataGridVer2(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Ac2_Config_Col1").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Ac2_Config_Col2").ToString
        'Priasure Unit
        Select Case MyBase.PressureUnit
            Case 0, 1
                dg_display.CellFormat(1, 1) = "{0:0.00}"
                dg_display.CellFormat(3, 1) = "{0:0.00}"
                dg_display.CellFormat(4, 1) = "{0:0.00}"
                dg_display.CellFormat(5, 1) = "{0:0.00}"
                dg_display.CellFormat(6, 1) = "{0:0.00}"
            Case 2
                dg_display.CellFormat(1, 1) = "{0:0}"
                dg_display.CellFormat(3, 1) = "{0:0}"
                dg_display.CellFormat(4, 1) = "{0:0}"
                dg_display.CellFormat(5, 1) = "{0:0}"
                dg_display.CellFormat(6, 1) = "{0:0}"
            Case 3
                dg_display.CellFormat(1, 1) = "{0:0.00}"
                dg_display.CellFormat(3, 1) = "{0:0.00}"
                dg_display.CellFormat(4, 1) = "{0:0.00}"
                dg_display.CellFormat(5, 1) = "{0:0.00}"
                dg_display.CellFormat(6, 1) = "{0:0.00}"
            Case 4
                dg_display.CellFormat(1, 1) = "{0:0.0}"
                dg_display.CellFormat(3, 1) = "{0:0.0}"
                dg_display.CellFormat(4, 1) = "{0:0.0}"
                dg_display.CellFormat(5, 1) = "{0:0.0}"
                dg_display.CellFormat(6, 1) = "{0:0.0}"

        End Select

        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"


        Return True
    End Function
    ''' <summary>
    ''' Version 1 has ten rows: six values, three delays and hysteresis. Every other version has
    ''' seven. The UpdateDataGrid label loops depend on this count, so it must be set before they
    ''' run.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        '' set table total columns 
        MyBase.m_intTableTotalColumns = 2

        If MyBase.Table_Version = 1 Then
            '' set table total rows
            MyBase.m_intTableTotalRows = 10
        Else
            '' set table total rows
            MyBase.m_intTableTotalRows = 7          ' ver 2 and 3

        End If
    End Sub

    ''' <summary>
    ''' Follows the same version split as CopyData, so the structure read from the buffer is the one
    ''' shown in the grid.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case MyBase.Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case 2
                UpdateDataGridVer2(dg_table)
            Case Else
                UpdateDataGridVer3(dg_table)
        End Select


    End Sub

    ''' <summary>
    ''' Labels come from language keys Ac2_Pressure_Row1 to Ac2_Pressure_Row10, put in rows 0 to 9;
    ''' key i goes to row i - 1. Values are then converted by controller kind.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        '' Update table first column according to the language

        For i = 1 To m_intTableTotalRows
            dg_table(i - 1, 0, -1) = Language("Ac2_Pressure_Row" & i)
        Next


        '' update grid fields second column (the first is the title) from the structure values

        If MyBase.ControllerType = 31 Or MyBase.ACType = DalnoMex.AC2000Type.AC2000PLUS Or MyBase.ControllerVersionMajor >= 8 Then
            ' The controller test here checks type 31, AC2000PLUS or major version 8 and above
            ' before ACB5. UpdateStructVer1 checks ACB5 first, so keep both orders in mind when
            ' changing either one. With VB Or, all three conditions are always evaluated. Rows map
            ' as: 0 t_winter, 1 max, 2 t_summer, 3 min, 4 alarm_lo, 5 alarm_hi, 9 hys.
            dg_table(0, 1, -1) = MyBase.TempToView(m_structPressure.t_winter, False)                  '' Temperature offset
            ' Only the max row stores the converted value as a string. The other pressure rows
            ' store the conversion result as returned.
            dg_table(1, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure.max, DalnoMex.DataDirection.VIEW).ToString '' Pressure 
            dg_table(2, 1, -1) = MyBase.TempToView(m_structPressure.t_summer, False)                  '' Temperature offset
            dg_table(3, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure.min, DalnoMex.DataDirection.VIEW)  '' Pressure 
            dg_table(4, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure.alarm_lo, DalnoMex.DataDirection.VIEW) '' Pressure 
            dg_table(5, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure.alarm_hi, DalnoMex.DataDirection.VIEW) '' Pressure 
            dg_table(9, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure.hys, DalnoMex.DataDirection.VIEW)      '' Pressure 
        ElseIf MyBase.ControllerType = ControllerTypeEnum.ACB5 Then
            ' ACB5 controllers use PressureConvertHP with argument 1 for viewing. The matching
            ' write in UpdateStructVer1 calls it with 0.
            dg_table(0, 1, -1) = MyBase.TempToView(m_structPressure.t_winter, False)                  '' Temperature offset
            dg_table(1, 1, -1) = MyBase.PressureConvertHP(m_structPressure.max, 1).ToString          '' Pressure 
            dg_table(2, 1, -1) = MyBase.TempToView(m_structPressure.t_summer, False)                  '' Temperature offset
            dg_table(3, 1, -1) = MyBase.PressureConvertHP(m_structPressure.min, 1)                   '' Pressure 
            dg_table(4, 1, -1) = MyBase.PressureConvertHP(m_structPressure.alarm_lo, 1)              '' Pressure 
            dg_table(5, 1, -1) = MyBase.PressureConvertHP(m_structPressure.alarm_hi, 1)              '' Pressure 
            dg_table(9, 1, -1) = MyBase.PressureConvertHP(m_structPressure.hys, 1)                   '' Pressure 
        Else
            ' Default path for controllers matching neither test above. Reading uses
            ' Pressure_Convert_AC2000, and writing back uses Pressure_Convert_Transmit_AC2000.
            dg_table(0, 1, -1) = MyBase.TempToView(m_structPressure.t_winter, False)                   '' Temperature offset
            dg_table(1, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure.max)           '' Pressure 
            dg_table(2, 1, -1) = MyBase.TempToView(m_structPressure.t_summer, False)                   '' Temperature offset
            dg_table(3, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure.min)           '' Pressure 
            dg_table(4, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure.alarm_lo)      '' Pressure 
            dg_table(5, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure.alarm_hi)      '' Pressure 
            dg_table(9, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure.hys)           '' Pressure 
        End If
        ' The three delay bytes are shown as raw numbers, with no unit conversion, for every
        ' controller kind.
        dg_table(6, 1, -1) = m_structPressure.open      '' Delay for open fan(s) 
        dg_table(7, 1, -1) = m_structPressure.close      '' Delay for closed fan(s) 
        dg_table(8, 1, -1) = m_structPressure.delay      '' Delay

        '' update Min/Max help array according to the grid values
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        MyBase.UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Version 2 has seven rows, so the loop runs i = 1 to 6 and writes keys Row1 to Row6 into rows
    ''' 0 to 5. Row 6 then gets key Row10, the same hysteresis label that version 1 puts in row 9.
    ''' </summary>
    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        '' Update table first column according to the language
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        For i = 1 To m_intTableTotalRows - 1
            dg_table(i - 1, 0, -1) = Language("Ac2_Pressure_Row" & i)
        Next
        dg_table(6, 0, -1) = Language("Ac2_Pressure_Row10")

        '' update grid fields second column (the first is the title) from the structure values
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If MyBase.ControllerType = 31 Or MyBase.ACType = DalnoMex.AC2000Type.AC2000PLUS Or MyBase.ControllerVersionMajor >= 8 Then
            ' Same controller tests and conversions as version 1. The only change is that hys goes
            ' to row 6, since there are no delay rows.
            dg_table(0, 1, -1) = MyBase.TempToView(m_structPressure_Ver2.t_winter, False)                  '' Temperature offset
            dg_table(1, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure_Ver2.max, DalnoMex.DataDirection.VIEW).ToString '' Pressure 
            dg_table(2, 1, -1) = MyBase.TempToView(m_structPressure_Ver2.t_summer, False)                  '' Temperature offset
            dg_table(3, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure_Ver2.min, DalnoMex.DataDirection.VIEW)  '' Pressure 
            dg_table(4, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure_Ver2.alarm_lo, DalnoMex.DataDirection.VIEW) '' Pressure 
            dg_table(5, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure_Ver2.alarm_hi, DalnoMex.DataDirection.VIEW) '' Pressure 
            dg_table(6, 1, -1) = MyBase.PressureConvert_AC2000PLUS_SE(m_structPressure_Ver2.hys, DalnoMex.DataDirection.VIEW)      '' Pressure 
        ElseIf MyBase.ControllerType = ControllerTypeEnum.ACB5 Then
            dg_table(0, 1, -1) = MyBase.TempToView(m_structPressure_Ver2.t_winter, False)                  '' Temperature offset
            dg_table(1, 1, -1) = MyBase.PressureConvertHP(m_structPressure_Ver2.max, 1).ToString          '' Pressure 
            dg_table(2, 1, -1) = MyBase.TempToView(m_structPressure_Ver2.t_summer, False)                  '' Temperature offset
            dg_table(3, 1, -1) = MyBase.PressureConvertHP(m_structPressure_Ver2.min, 1)                   '' Pressure 
            dg_table(4, 1, -1) = MyBase.PressureConvertHP(m_structPressure_Ver2.alarm_lo, 1)              '' Pressure 
            dg_table(5, 1, -1) = MyBase.PressureConvertHP(m_structPressure_Ver2.alarm_hi, 1)              '' Pressure 
            dg_table(6, 1, -1) = MyBase.PressureConvertHP(m_structPressure_Ver2.hys, 1)                   '' Pressure 
        Else
            dg_table(0, 1, -1) = MyBase.TempToView(m_structPressure_Ver2.t_winter, False)                   '' Temperature offset
            dg_table(1, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure_Ver2.max)           '' Pressure 
            dg_table(2, 1, -1) = MyBase.TempToView(m_structPressure_Ver2.t_summer, False)                   '' Temperature offset
            dg_table(3, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure_Ver2.min)           '' Pressure 
            dg_table(4, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure_Ver2.alarm_lo)      '' Pressure 
            dg_table(5, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure_Ver2.alarm_hi)      '' Pressure 
            dg_table(6, 1, -1) = MyBase.Pressure_Convert_AC2000(m_structPressure_Ver2.hys)           '' Pressure 

        End If


        '' update Min/Max help array according to the grid values
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        MyBase.UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Version 3 has no branch on controller kind: every pressure goes through
    ''' PressureConvert_NEW_FOR_AC2000. Labels follow the same seven-row scheme as version 2, with
    ''' Row10 in row 6.
    ''' </summary>
    Private Sub UpdateDataGridVer3(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 1 To (m_intTableTotalRows - 1)
            dg_table(i - 1, 0, -1) = Language("Ac2_Pressure_Row" & i)
        Next
        dg_table(6, 0, -1) = Language("Ac2_Pressure_Row10")

        dg_table(0, 1, -1) = MyBase.TempToView(m_structPressure_Ver3.t_winter, False)                  '' Temperature offset
        dg_table(1, 1, -1) = MyBase.PressureConvert_NEW_FOR_AC2000(m_structPressure_Ver3.max).ToString          '' Pressure 
        dg_table(2, 1, -1) = MyBase.TempToView(m_structPressure_Ver3.t_summer, False)                  '' Temperature offset
        dg_table(3, 1, -1) = MyBase.PressureConvert_NEW_FOR_AC2000(m_structPressure_Ver3.min)                   '' Pressure 
        dg_table(4, 1, -1) = MyBase.PressureConvert_NEW_FOR_AC2000(m_structPressure_Ver3.alarm_lo)              '' Pressure 
        dg_table(5, 1, -1) = MyBase.PressureConvert_NEW_FOR_AC2000(m_structPressure_Ver3.alarm_hi)              '' Pressure 
        dg_table(6, 1, -1) = MyBase.PressureConvert_NEW_FOR_AC2000(m_structPressure_Ver3.hys)                   '' Pressure

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Follows the same version split as CopyData, so edits land in the same structure that will be
    ''' copied to the buffer.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case MyBase.Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case 2
                UpdateStructVer2(dg_table, dg_display)
            Case Else
                UpdateStructVer3(dg_table, dg_display)
        End Select

    End Sub

    ''' <summary>
    ''' Temperatures are read from dg_table, but pressures and delays from dg_display. The display
    ''' values are the ones that carry the unit formatting set in PrepareGridForDisplay. Each branch
    ''' runs the reverse conversion of the matching view path in UpdateDataGridVer1.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        ' ACB5 is tested first here, before the type 31 / AC2000PLUS / version-8 test that the
        ' view path puts first.
        If MyBase.ControllerType = ControllerTypeEnum.ACB5 Then
            m_structPressure.t_winter = MyBase.TempToTransmit(dg_table(0, 1, -1))             '' Temperature offset
            m_structPressure.max = MyBase.PressureConvertHP(dg_display(1, 1), 0)              '' Pressure 
            m_structPressure.t_summer = MyBase.TempToTransmit(dg_table(2, 1, -1))             '' Temperature offset
            m_structPressure.min = MyBase.PressureConvertHP(dg_display(3, 1), 0)               '' Pressure 
            m_structPressure.alarm_lo = MyBase.PressureConvertHP(dg_display(4, 1), 0)          '' Pressure 
            m_structPressure.alarm_hi = MyBase.PressureConvertHP(dg_display(5, 1), 0)           '' Pressure 
            m_structPressure.hys = MyBase.PressureConvertHP(dg_display(9, 1), 0)               '' Pressure 
        ElseIf MyBase.ControllerType = 31 Or MyBase.ACType = DalnoMex.AC2000Type.AC2000PLUS Or MyBase.ControllerVersionMajor >= 8 Then
            ' PressureConvert_AC2000PLUS_SE is the same routine used for viewing, told by
            ' DataDirection.TRANSMIT to convert back to the stored value.
            m_structPressure.t_winter = MyBase.TempToTransmit(dg_table(0, 1, -1))             '' Temperature offset
            m_structPressure.max = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(1, 1), DalnoMex.DataDirection.TRANSMIT)              '' Pressure 
            m_structPressure.t_summer = MyBase.TempToTransmit(dg_table(2, 1, -1))             '' Temperature offset
            m_structPressure.min = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(3, 1), DalnoMex.DataDirection.TRANSMIT)               '' Pressure 
            m_structPressure.alarm_lo = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(4, 1), DalnoMex.DataDirection.TRANSMIT)          '' Pressure 
            m_structPressure.alarm_hi = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(5, 1), DalnoMex.DataDirection.TRANSMIT)           '' Pressure 
            m_structPressure.hys = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(9, 1), DalnoMex.DataDirection.TRANSMIT)               '' Pressure 
        Else
            m_structPressure.t_winter = MyBase.TempToTransmit(dg_table(0, 1, -1))                '' Temperature offset
            m_structPressure.max = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(1, 1))              '' Pressure 
            m_structPressure.t_summer = MyBase.TempToTransmit(dg_table(2, 1, -1))             '' Temperature offset
            m_structPressure.min = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(3, 1))               '' Pressure 
            m_structPressure.alarm_lo = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(4, 1))          '' Pressure 
            m_structPressure.alarm_hi = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(5, 1))           '' Pressure 
            m_structPressure.hys = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(9, 1))             '' Pressure 
        End If

        ' CType from Object to Byte rounds a fractional value to the nearest whole number (halves
        ' to even). It throws for values outside 0 to 255 or for text that is not a number.
        ' ValueValidationVer1 limits rows 6 and 7 to 1–99 and row 8 to 0–99 as they are edited.
        m_structPressure.open = CType(dg_display(6, 1), Byte)            '' Delay for open fan(s) 
        m_structPressure.close = CType(dg_display(7, 1), Byte)              '' Delay for closed fan(s) 
        m_structPressure.delay = CType(dg_display(8, 1), Byte)             '' Delay
    End Sub
    ''' <summary>
    ''' Same three controller paths as version 1, but hys is read from row 6, and there are no delay
    ''' bytes to fill.
    ''' </summary>
    Private Sub UpdateStructVer2(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)


        If MyBase.ControllerType = ControllerTypeEnum.ACB5 Then
            m_structPressure_Ver2.t_winter = MyBase.TempToTransmit(dg_table(0, 1, -1))             '' Temperature offset
            m_structPressure_Ver2.max = MyBase.PressureConvertHP(dg_display(1, 1), 0)              '' Pressure 
            m_structPressure_Ver2.t_summer = MyBase.TempToTransmit(dg_table(2, 1, -1))             '' Temperature offset
            m_structPressure_Ver2.min = MyBase.PressureConvertHP(dg_display(3, 1), 0)               '' Pressure 
            m_structPressure_Ver2.alarm_lo = MyBase.PressureConvertHP(dg_display(4, 1), 0)          '' Pressure 
            m_structPressure_Ver2.alarm_hi = MyBase.PressureConvertHP(dg_display(5, 1), 0)           '' Pressure 
            m_structPressure_Ver2.hys = MyBase.PressureConvertHP(dg_display(6, 1), 0)               '' Pressure 
        ElseIf MyBase.ControllerType = 31 Or MyBase.ACType = DalnoMex.AC2000Type.AC2000PLUS Or MyBase.ControllerVersionMajor >= 8 Then
            m_structPressure_Ver2.t_winter = MyBase.TempToTransmit(dg_table(0, 1, -1))             '' Temperature offset
            m_structPressure_Ver2.max = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(1, 1), DalnoMex.DataDirection.TRANSMIT)              '' Pressure 
            m_structPressure_Ver2.t_summer = MyBase.TempToTransmit(dg_table(2, 1, -1))             '' Temperature offset
            m_structPressure_Ver2.min = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(3, 1), DalnoMex.DataDirection.TRANSMIT)               '' Pressure 
            m_structPressure_Ver2.alarm_lo = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(4, 1), DalnoMex.DataDirection.TRANSMIT)          '' Pressure 
            m_structPressure_Ver2.alarm_hi = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(5, 1), DalnoMex.DataDirection.TRANSMIT)           '' Pressure 
            m_structPressure_Ver2.hys = MyBase.PressureConvert_AC2000PLUS_SE(dg_display(6, 1), DalnoMex.DataDirection.TRANSMIT)               '' Pressure 
        Else
            m_structPressure_Ver2.t_winter = MyBase.TempToTransmit(dg_table(0, 1, -1))                '' Temperature offset
            m_structPressure_Ver2.max = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(1, 1))              '' Pressure 
            m_structPressure_Ver2.t_summer = MyBase.TempToTransmit(dg_table(2, 1, -1))             '' Temperature offset
            m_structPressure_Ver2.min = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(3, 1))               '' Pressure 
            m_structPressure_Ver2.alarm_lo = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(4, 1))          '' Pressure 
            m_structPressure_Ver2.alarm_hi = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(5, 1))           '' Pressure 
            m_structPressure_Ver2.hys = MyBase.Pressure_Convert_Transmit_AC2000(dg_display(6, 1))             '' Pressure 
        End If

    End Sub

    ''' <summary>
    ''' Like UpdateDataGridVer3, it has no controller branch. All five pressures are converted with
    ''' PressureTransmit_NEW_FOR_AC2000 into the Byte fields.
    ''' </summary>
    Private Sub UpdateStructVer3(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        m_structPressure_Ver3.t_winter = MyBase.TempToTransmit(dg_table(0, 1, -1))             '' Temperature offset
        m_structPressure_Ver3.max = MyBase.PressureTransmit_NEW_FOR_AC2000(dg_display(1, 1))              '' Pressure 
        m_structPressure_Ver3.t_summer = MyBase.TempToTransmit(dg_table(2, 1, -1))             '' Temperature offset
        m_structPressure_Ver3.min = MyBase.PressureTransmit_NEW_FOR_AC2000(dg_display(3, 1))               '' Pressure 
        m_structPressure_Ver3.alarm_lo = MyBase.PressureTransmit_NEW_FOR_AC2000(dg_display(4, 1))          '' Pressure 
        m_structPressure_Ver3.alarm_hi = MyBase.PressureTransmit_NEW_FOR_AC2000(dg_display(5, 1))           '' Pressure 
        m_structPressure_Ver3.hys = MyBase.PressureTransmit_NEW_FOR_AC2000(dg_display(6, 1))               '' Pressure 

    End Sub

    ''' <summary>
    ''' Version 1 has its own rules because of its ten-row layout. All other versions, including 3,
    ''' share the version 2 ranges.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        Else
            ValueValidationVer2(row_num, col_num, dg_table)
        End If
    End Sub
    ''' <summary>
    ''' Runs once per edited cell. help_array keeps the last accepted value of each cell. A rejected
    ''' entry is replaced by that stored value, and an accepted one becomes the new stored value.
    ''' Ranges are chosen by row number and, for pressures, by PressureUnit.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        '' Set min and max defalt values
        '' These values use to check each enterd value by user.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim val_min As Object = 0, val_max As Object = 0, val_name As Object

        '' update val_name rom the grid values
        ''''''''''''''''''''''''''''''''''''''''''''
        val_name = dg_table(row_num, col_num, -1)


        ''' First Check if the values is not a minus, If it is then no change allowed.
        If Not (Utilities.CheckMinus(val_name)) Or Not (IsNumeric(val_name)) Then '' The new value is a minus
            ' An entry that fails CheckMinus or is not numeric is silently reverted, with no
            ' message. For example, typing abc restores the previous value and skips the range
            ' check.
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Rows 0 to 9 each fall into one of the cases below, so every row has a range. The
        ' defaults of 0 only apply if a row number outside 0–9 arrives.
        Select Case row_num
            '' Temperature Offset
            Case 0, 2
                ' Offsets are limited to 0–50 converted through ACTempToView. When
                ' SensorTemperatureLimit is 0 the upper bound drops to 40, so an entry equal to
                ' the converted 45 passes in one case and fails in the other.
                val_min = MyBase.ACTempToView(0, False)
                val_max = MyBase.ACTempToView(50, False)
                If MyBase.SensorTemperatureLimit = 0 Then
                    val_min = MyBase.ACTempToView(0, False)
                    val_max = MyBase.ACTempToView(40, False)
                End If
                '' Pressure
            Case 1, 3, 4, 5, 9

                ' Each unit has its own ceiling: unit 0 allows 0 to 1.24, unit 1 0 to 0.5, unit 2
                ' 0 to 124, unit 3 0 to 1.27, and unit 4 0 to 12.7. Format turns val_min, and for
                ' unit 1 also val_max, into strings such as 0.00 before they reach
                ' CheckMinMaxValue and the message. A PressureUnit outside 0–4 leaves both limits
                ' at 0.
                Select Case MyBase.PressureUnit
                    Case 0
                        val_min = 0
                        val_max = 1.24
                        val_min = Format(val_min, "0.00")

                    Case 1
                        val_min = 0
                        val_max = 0.5
                        val_min = Format(val_min, "0.00")
                        val_max = Format(val_max, "0.00")
                    Case 2
                        val_min = 0
                        val_max = 124
                    Case 3
                        val_min = 0
                        val_max = 1.27
                        val_min = Format(val_min, "0.00")
                    Case 4
                        val_min = 0
                        val_max = 12.7
                        val_min = Format(val_min, "0.0")
                End Select

            ' The open and close delays must be at least 1, while the plain delay in row 8 may be
            ' 0. All three stop at 99, which also keeps them within the Byte range used in
            ' UpdateStructVer1.
            Case 6 '' delay open
                val_min = 1
                val_max = 99
            Case 7 '' delay close
                val_min = 1
                val_max = 99
            Case 8 'delay
                val_min = 0
                val_max = 99
        End Select

        ''Then check if the value is in range.
        If Not (Utilities.CheckMinMaxValue(val_name, val_min, val_max)) Then
            ' The message shows the limits chosen above, then the cell is put back to its last
            ' accepted value, so the grid never keeps an out-of-range entry.
            Utilities.ShowMinMaxMsg(CStr(Language("Ac2_Msg0")), val_min, val_max)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        Else
            ' Storing the accepted value here is what lets a later rejected edit fall back to it.
            help_array(row_num, col_num) = val_name
        End If


    End Sub
    ''' <summary>
    ''' Same checks as version 1 for the seven-row layout: rows 0 and 2 are temperatures and rows 1,
    ''' 3, 4, 5 and 6 are pressures. With no delay rows, there are no 1–99 cases. A row outside 0–6
    ''' keeps limits of 0 and 0.
    ''' </summary>
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        '' Set min and max defalt values
        '' These values use to check each enterd value by user.
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim val_min As Object = 0, val_max As Object = 0, val_name As Object

        '' update val_name rom the grid values
        ''''''''''''''''''''''''''''''''''''''''''''
        val_name = dg_table(row_num, col_num, -1)


        ''' First Check if the values is not a minus, If it is then no change allowed.
        If Not (Utilities.CheckMinus(val_name)) Or Not (IsNumeric(val_name)) Then '' The new value is a minus
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Row 6 is now hysteresis, so it takes the pressure limits rather than the delay limits it
        ' has in version 1.
        Select Case row_num
            '' Temperature Offset
            Case 0, 2
                val_min = MyBase.ACTempToView(0, False)
                val_max = MyBase.ACTempToView(50, False)
                If MyBase.SensorTemperatureLimit = 0 Then
                    val_min = MyBase.ACTempToView(0, False)
                    val_max = MyBase.ACTempToView(40, False)
                End If
                '' Pressure
            Case 1, 3, 4, 5, 6
                ' The unit table is the same as in ValueValidationVer1, so a change to a ceiling
                ' must be made in both methods. Version 3 stores these pressures as Byte but is
                ' checked against the same limits.
                Select Case MyBase.PressureUnit
                    Case 0
                        val_min = 0
                        val_max = 1.24
                        val_min = Format(val_min, "0.00")

                    Case 1
                        val_min = 0
                        val_max = 0.5
                        val_min = Format(val_min, "0.00")
                        val_max = Format(val_max, "0.00")
                    Case 2
                        val_min = 0
                        val_max = 124
                    Case 3
                        val_min = 0
                        val_max = 1.27
                        val_min = Format(val_min, "0.00")
                    Case 4
                        val_min = 0
                        val_max = 12.7
                        val_min = Format(val_min, "0.0")
                End Select
        End Select

        ''Then check if the value is in range.
        If Not (Utilities.CheckMinMaxValue(val_name, val_min, val_max)) Then
            ' Reports the range and reverts to the stored value in help_array, exactly as in
            ' ValueValidationVer1.
            Utilities.ShowMinMaxMsg(CStr(Language("Ac2_Msg0")), val_min, val_max)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        Else
            ' The accepted entry becomes the fallback value for the next edit of this cell.
            help_array(row_num, col_num) = val_name
        End If


    End Sub


End Class
