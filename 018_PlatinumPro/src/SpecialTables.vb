' Three classes map fixed controller tables between the conversion buffer conv_buf, an array of
' records and an on-screen grid. Foggers and CoolPad each hold 21 seven-field day records and show
' records 1 to 20 as grid rows. ExtraSystems holds four eight-field records and shows them
' transposed, with one field per row and one system per column. In every class the record array is
' the shared state: CopyData moves it to or from conv_buf, ConvertDataFromStructureToDataTable
' copies it into the grid table, and UpdateStruct writes edited cells back. SetRowsAndColsNum must
' run before the grid methods, because they loop over the counts it sets.
Imports DalnoMex
Imports SolnoLio
''' <summary>
''' Table with command ID 37. Its column 3 header depends on memory version and controller type, and
''' its grid maps one record per row.
''' </summary>
Public Class Foggers : Inherits cPlatinumProTable
    Public Sub New()
        m_intTableCommandID = 37
        _ShowColumnsHeader = True
        enable_send_to = True
        ' The record size comes from the structure's own field types, so adding or retyping a
        ' field changes it, and CopyData must follow the same change.
        m_intRecordSize = Len(m_structFoggers(0))
    End Sub


    ''' <summary>
    ''' There are 21 slots but only 20 grid rows. Slot 0 is exchanged with conv_buf in CopyData,
    ''' while the grid only reads and writes slots 1 to 20.
    ''' </summary>
    Private ARRAY_SIZE As Short = 21
    Private m_structFoggers(ARRAY_SIZE - 1) As Foggers_Struct

    ''' <summary>
    ''' Declaration order matches the conversion order in CopyData, with From_Temp as the last and
    ''' only Single field.
    ''' </summary>
    Private Structure Foggers_Struct
        Dim Day As Short
        Dim Start_Time As Short
        Dim end_time As Short
        Dim To_Hum As Short
        Dim On_Sec As Short
        Dim Off_Sec As Short
        Dim From_Temp As Single
    End Structure
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim Cnt As Short
        Dim conv_ind As Integer = 1
        Dim Cnt2 As Integer = 0
        Dim CONV_LENGTH As Integer = m_intTotalTableDataSize


        ' Cnt counts buffer positions in steps of one record length. For example, a total size of
        ' three record lengths gives Cnt = 1, 1+L and 1+2L, so records go into slots 0, 1 and 2.
        ' The number of records handled is the total size divided by L, rounded up.
        For Cnt = 1 To CONV_LENGTH Step Len(m_structFoggers(1))
            ' One converter call per field serves both directions, and conv_ind carries the buffer
            ' position from call to call. Reordering these lines changes the buffer layout for
            ' reads and writes alike.
            Utilities.ElementConverterA(conv_buf, m_structFoggers(Cnt2).Day, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, m_structFoggers(Cnt2).Start_Time, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, m_structFoggers(Cnt2).end_time, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, m_structFoggers(Cnt2).To_Hum, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, m_structFoggers(Cnt2).On_Sec, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, m_structFoggers(Cnt2).Off_Sec, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, m_structFoggers(Cnt2).From_Temp, data_direction, conv_ind)
            ' Cnt2 indexes records separately from Cnt, which tracks buffer positions.
            Cnt2 += 1
        Next
    End Sub

    ''' <summary>
    ''' Sets header texts, centred alignment and per-column format strings, and always returns True.
    ''' Column 3 holds From_Temp after DiffToView.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Day")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_StartTime")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("PP_EndTime")
        ' Below memory version 15 the column is always labelled as a target difference. From 15
        ' on, only Gen and Prime controllers get the temperature difference label.
        If m_intMemoryVersion < 15 Then
            dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_TargetDiff")
        Else
            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_Pro_Gen, ControllerType.Platinum_Pro_Prime
                    dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_TempDiff")

                Case Else
                    dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_TargetDiff")

            End Select
        End If

        dg_display.TheDataGrid.Columns(4).HeaderText = Language.Item("PP_ToHumidity")
        dg_display.TheDataGrid.Columns(5).HeaderText = Language.Item("PP_OnSec")
        dg_display.TheDataGrid.Columns(6).HeaderText = Language.Item("PP_OffSec")

        ' The column count comes from SetRowsAndColsNum, so with 7 columns this aligns columns 0
        ' to 6. At zero the loop does nothing.
        For ind As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(ind) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.ColumnFormat(0) = "{0:0}"
        ' In a custom numeric format ':' is a literal, so a numeric cell value of 630 prints as
        ' 06:30.
        dg_display.ColumnFormat(1) = "{0:00:00}"
        dg_display.ColumnFormat(2) = "{0:00:00}"
        dg_display.ColumnFormat(3) = "{0:0.0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"

        Return True
    End Function

    ''' <summary>
    ''' The 20 rows map to array slots 1 to 20, and the 7 columns match the seven record fields.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 20
        m_intTableTotalColumns = 7
    End Sub

    ''' <summary>
    ''' Row Cnt shows slot Cnt+1, so row 0 is slot 1 and row 19 is slot 20. The grid places
    ''' From_Temp in column 3, ahead of To_Hum, unlike the structure order.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim Cnt As Integer

        For Cnt = 0 To m_intTableTotalRows - 1
            dg_table.AddData(m_structFoggers(Cnt + 1).Day, Cnt, 0)
            dg_table.AddData(Utilities.FromNumToTime(m_structFoggers(Cnt + 1).Start_Time), Cnt, 1)
            dg_table.AddData(Utilities.FromNumToTime(m_structFoggers(Cnt + 1).end_time), Cnt, 2)
            dg_table.AddData(DiffToView(m_structFoggers(Cnt + 1).From_Temp), Cnt, 3)
            dg_table.AddData(m_structFoggers(Cnt + 1).To_Hum, Cnt, 4)
            dg_table.AddData(m_structFoggers(Cnt + 1).On_Sec, Cnt, 5)
            dg_table.AddData(m_structFoggers(Cnt + 1).Off_Sec, Cnt, 6)
        Next
        ' Runs once, after every row is filled, so it receives the complete table.
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Reverses the display mapping: slot Cnt takes row Cnt-1, times pass through FromTimeToNum and
    ''' column 3 through DiffToTransmit. The other cells are assigned straight into Short fields.
    ''' Slot 0 is left as CopyData last filled it.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim Cnt As Integer

        For Cnt = 1 To m_intTableTotalRows
            m_structFoggers(Cnt).Day = dg_table(Cnt - 1, 0)
            m_structFoggers(Cnt).Start_Time = Utilities.FromTimeToNum(dg_table(Cnt - 1, 1))
            m_structFoggers(Cnt).end_time = Utilities.FromTimeToNum(dg_table(Cnt - 1, 2))
            m_structFoggers(Cnt).From_Temp = DiffToTransmit(dg_table(Cnt - 1, 3))
            m_structFoggers(Cnt).To_Hum = dg_table(Cnt - 1, 4)
            m_structFoggers(Cnt).On_Sec = dg_table(Cnt - 1, 5)
            m_structFoggers(Cnt).Off_Sec = dg_table(Cnt - 1, 6)
        Next

    End Sub


End Class

''' <summary>
''' Table with command ID 36. It has the same record shape, slot-to-row mapping and formats as
''' Foggers under other field names, but labels column 3 as a tunnel difference for older memory
''' versions and for controllers other than Gen and Prime.
''' </summary>
Public Class CoolPad : Inherits cPlatinumProTable
    Public Sub New()
        m_intTableCommandID = 36
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub


    Private ARRAY_SIZE As Short = 21
    ''' <summary>
    ''' Slot 0 is converted in CopyData but never shown. Grid rows use slots 1 to 20.
    ''' </summary>
    Private Cool_Pad(ARRAY_SIZE - 1) As CoolPad_Struct

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim Cnt As Short
        Dim conv_ind As Integer = 1
        Dim Cnt2 As Integer = 0
        Dim CONV_LENGTH As Integer = m_intTotalTableDataSize


        ' Each pass handles one record of Cool_Pad, selected by Cnt2, while Cnt advances by one
        ' record length through the buffer.
        For Cnt = 1 To CONV_LENGTH Step Len(Cool_Pad(1))
            Utilities.ElementConverterA(conv_buf, Cool_Pad(Cnt2).Day, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, Cool_Pad(Cnt2).start, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, Cool_Pad(Cnt2).P_End, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, Cool_Pad(Cnt2).To_Hum, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, Cool_Pad(Cnt2).P_On, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, Cool_Pad(Cnt2).Off, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, Cool_Pad(Cnt2).From_Temp, data_direction, conv_ind)
            Cnt2 += 1
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Day")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_StartTime")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("PP_EndTime")
        If m_intMemoryVersion < 15 Then
            dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_TunnelDiff")
        Else

            Select Case m_enumPlatinumType
                Case ControllerType.Platinum_Pro_Gen, ControllerType.Platinum_Pro_Prime
                    dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_TempDiff")

                Case Else
                    dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_TunnelDiff")

            End Select
        End If
        dg_display.TheDataGrid.Columns(4).HeaderText = Language.Item("PP_ToHumidity")
        dg_display.TheDataGrid.Columns(5).HeaderText = Language.Item("PP_OnSec")
        dg_display.TheDataGrid.Columns(6).HeaderText = Language.Item("PP_OffSec")

        For ind As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(ind) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:00:00}"
        dg_display.ColumnFormat(2) = "{0:00:00}"
        dg_display.ColumnFormat(3) = "{0:0.0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 20
        m_intTableTotalColumns = 7
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim Cnt As Integer

        For Cnt = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Cool_Pad(Cnt + 1).Day, Cnt, 0)
            dg_table.AddData(Utilities.FromNumToTime(Cool_Pad(Cnt + 1).start), Cnt, 1)
            dg_table.AddData(Utilities.FromNumToTime(Cool_Pad(Cnt + 1).P_End), Cnt, 2)
            dg_table.AddData(DiffToView(Cool_Pad(Cnt + 1).From_Temp), Cnt, 3)
            dg_table.AddData(Cool_Pad(Cnt + 1).To_Hum, Cnt, 4)
            dg_table.AddData(Cool_Pad(Cnt + 1).P_On, Cnt, 5)
            dg_table.AddData(Cool_Pad(Cnt + 1).Off, Cnt, 6)
        Next
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim Cnt As Integer

        ' A zero-based loop with slot Cnt+1 gives the same row-to-slot mapping as the display
        ' side.
        For Cnt = 0 To m_intTableTotalRows - 1
            Cool_Pad(Cnt + 1).Day = dg_table(Cnt, 0)
            Cool_Pad(Cnt + 1).start = Utilities.FromTimeToNum(dg_table(Cnt, 1))
            Cool_Pad(Cnt + 1).P_End = Utilities.FromTimeToNum(dg_table(Cnt, 2))
            Cool_Pad(Cnt + 1).From_Temp = DiffToTransmit(dg_table(Cnt, 3))
            Cool_Pad(Cnt + 1).To_Hum = dg_table(Cnt, 4)
            Cool_Pad(Cnt + 1).P_On = dg_table(Cnt, 5)
            Cool_Pad(Cnt + 1).Off = dg_table(Cnt, 6)
        Next

    End Sub

End Class


''' <summary>
''' Table with command ID 40 deriving from cTable directly. It holds four systems, each with a time
''' window, temperature and humidity ranges and on/off seconds, shown one system per grid column.
''' </summary>
Public Class ExtraSystems : Inherits SolnoLio.cTable

    'EXTRA_SYSTEM_10 cll 	    	;BBC		00h     00
    'EXTRA_SYSTEM_11 cll 	    	;PANEL Y	00h     04
    'EXTRA_SYSTEM_12 cll 	    	;PANEL X	00h     08
    'EXTRA_SYSTEM_13 cll 	    	;HEATER		00h     12
    'EXTRA_SYSTEM_20 cll             ;BOX1       00h     16
    'EXTRA_SYSTEM_21 cll 	    	;BOX2		00h     20
    'EXTRA_SYSTEM_22 cll 	    	;BOX3		00h     24
    'EXTRA_SYSTEM_23 cll 	    	;BOX4		00h     28
    '=====================================================================================
    Private Const TOTAL_EXT_SYS As Short = 4
    ''' <summary>
    ''' Slots 0 to 3 correspond to grid columns 1 to 4.
    ''' </summary>
    Private extra_systems(TOTAL_EXT_SYS - 1) As ExtraSystems_Struct

    Public Sub New()
        m_intTableCommandID = 40
        _ShowColumnsHeader = True
        enable_send_to = True

    End Sub

    ''' <summary>
    ''' Always converts exactly four records, whatever m_intTotalTableDataSize holds. Within a
    ''' record the humidity fields come before the temperature fields, which is not the grid row
    ''' order.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim chan_Ind As Integer
        Dim conv_ind As Integer = 1

        For chan_Ind = 1 To TOTAL_EXT_SYS
            Utilities.ElementConverterA(conv_buf, extra_systems(chan_Ind - 1).Start_Time, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, extra_systems(chan_Ind - 1).End_time, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, extra_systems(chan_Ind - 1).From_Hum, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, extra_systems(chan_Ind - 1).To_Hum, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, extra_systems(chan_Ind - 1).On_Sec, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, extra_systems(chan_Ind - 1).Off_Sec, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, extra_systems(chan_Ind - 1).From_Temp, data_direction, conv_ind)
            Utilities.ElementConverterA(conv_buf, extra_systems(chan_Ind - 1).To_Temp, data_direction, conv_ind)
        Next
    End Sub
    ''' <summary>
    ''' The grid is transposed, with fields as rows and systems as columns, so format strings are
    ''' set per row rather than per column.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim Ind As Integer
        For Ind = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(Ind) = DataGridViewContentAlignment.MiddleCenter
        Next


        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_EXTRA_SYSTEM_system")
        ' Column 0 holds the field labels, so it is locked against editing.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' The integer is converted to the header text, so the columns read 1 to 4, one per system.
        dg_display.TheDataGrid.Columns(1).HeaderText = 1
        dg_display.TheDataGrid.Columns(2).HeaderText = 2
        dg_display.TheDataGrid.Columns(3).HeaderText = 3
        dg_display.TheDataGrid.Columns(4).HeaderText = 4


        ' Rows 0 and 1 are times, rows 2 and 3 are temperatures with one decimal, and rows 4 to 7
        ' are whole numbers.
        dg_display.RowFormat(0) = "{0:00:00}"
        dg_display.RowFormat(1) = "{0:00:00}"
        dg_display.RowFormat(2) = "{0:0.0}"
        dg_display.RowFormat(3) = "{0:0.0}"
        dg_display.RowFormat(4) = "{0:0}"
        dg_display.RowFormat(5) = "{0:0}"
        dg_display.RowFormat(6) = "{0:0}"
        dg_display.RowFormat(7) = "{0:0}"

        Return True
    End Function


    ''' <summary>
    ''' The 5 columns are one label column plus four systems. The 8 rows are one per record field.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intTableTotalRows = 8
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Dim Cnt As Integer
        For Cnt = 1 To m_intTableTotalRows
            ' Str puts a leading space before a positive number and Trim removes it, so Cnt = 3
            ' looks up PP_EXTRA_SYSTEM3 for row 2.
            dg_table.AddData(Language.Item("PP_EXTRA_SYSTEM" & Trim(Str(Cnt))), Cnt - 1, 0)
        Next

        ' Columns minus 2 is 3, so Cnt runs from 0 to 3 and system Cnt fills column Cnt+1.
        For Cnt = 0 To m_intTableTotalColumns - 2

            dg_table.AddData(Utilities.FromNumToTime(extra_systems(Cnt).Start_Time), 0, Cnt + 1)
            dg_table.AddData(Utilities.FromNumToTime(extra_systems(Cnt).End_time), 1, Cnt + 1)
            ' IIf evaluates both arguments, so TempToView still runs when the stored value is
            ' zero. Only its result is dropped, and 0.0 is shown instead.
            dg_table.AddData(IIf(extra_systems(Cnt).From_Temp = 0, 0.0, TempToView(extra_systems(Cnt).From_Temp, False)), 2, Cnt + 1)
            dg_table.AddData(IIf(extra_systems(Cnt).To_Temp = 0, 0.0, TempToView(extra_systems(Cnt).To_Temp, False)), 3, Cnt + 1)
            ' Rows 4 to 7 take the humidity range and the on and off seconds of this system.
            dg_table.AddData(String.Format(extra_systems(Cnt).From_Hum, "##0"), 4, Cnt + 1)
            dg_table.AddData(String.Format(extra_systems(Cnt).To_Hum, "##0"), 5, Cnt + 1)
            dg_table.AddData(String.Format(extra_systems(Cnt).On_Sec, "##0"), 6, Cnt + 1)
            dg_table.AddData(String.Format(extra_systems(Cnt).Off_Sec, "##0"), 7, Cnt + 1)
        Next
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim Cnt As Integer

        ' Columns minus 1 is 4, so Cnt runs from 1 to 4 and column Cnt goes into slot Cnt-1. Rows
        ' are read by display position, not by CopyData order.
        For Cnt = 1 To m_intTableTotalColumns - 1
            extra_systems(Cnt - 1).Start_Time = Utilities.FromTimeToNum(dg_table(0, Cnt))
            extra_systems(Cnt - 1).End_time = Utilities.FromTimeToNum(dg_table(1, Cnt))
            extra_systems(Cnt - 1).From_Temp = TempToTransmit(dg_table(2, Cnt))
            extra_systems(Cnt - 1).To_Temp = TempToTransmit(dg_table(3, Cnt))
            extra_systems(Cnt - 1).From_Hum = dg_table(4, Cnt)
            extra_systems(Cnt - 1).To_Hum = dg_table(5, Cnt)
            extra_systems(Cnt - 1).On_Sec = dg_table(6, Cnt)
            extra_systems(Cnt - 1).Off_Sec = dg_table(7, Cnt)
        Next
    End Sub

    ''' <summary>
    ''' The override has an empty body, so no per-cell check runs for this table through this call.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class
