' Three grid-backed tables derived from SolnoLio.cPlatinumTable: relay layout (command &H32),
' analog sensor inputs (&H33) and digital sensor inputs (&H34). Each keeps its values in private
' arrays and overrides the same hooks. CopyData moves the arrays to or from conv_buf in the given
' direction. SetRowsAndColsNum sizes the grid, ConvertDataFromStructureToDataTable fills the grid
' table from the arrays, PrepareGridForDisplay sets headers and combo or checkbox cells, and
' UpdateStruct writes edited grid values back. Most hooks check Table_Version and call one private
' routine, doing nothing for other versions. In every table, grid row r stands for array element r
' + 1. The relay table also feeds a one-cell lower grid that names the card type of the selected
' relay.
Option Explicit On
Imports System.ComponentModel
Imports DalnoMex
Imports DalnoMex.Utilities

''' <summary>
''' Relay layout table with two record arrays. When Table_Version is 8, the relay lookups read
''' P_Relay_Layout_Ver8; otherwise they read P_Relay_Layout. Each record pairs a function code
''' (Func) with a Mode bit field.
''' </summary>
Public Class RelayLayout_PCI
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Holds 82 elements (0 to 81). Relay, RelayExist and RelayPlace read it when Table_Version is
    ''' not 8, and ToArray always reads it.
    ''' </summary>
    Private P_Relay_Layout(81) As RelayLayout_Struct
    ''' <summary>
    ''' The version 8 records, filled by CopyDataVer8. UpdateStructVer8 rewrites their Mode from the
    ''' checkbox columns.
    ''' </summary>
    Private P_Relay_Layout_Ver8(81) As RelayLayout_Struct_Ver8

    Public Sub New()
        m_intTableCommandID = &H32
        _ShowColumnsHeader = True
        ' Len of a structure element gives the byte size of its fields, so the record size always
        ' follows the version 8 layout.
        m_intRecordSize = Len(P_Relay_Layout_Ver8(1))
        m_boolShowDownGrid = True
        ' Backing table for the lower grid: one column and one row. Its single cell holds the
        ' localized card type name, written by DisplayDataGridVer8 and UpdateRelayStatus.
        m_objDtForDownGrid = New DataTable
        m_objDtForDownGrid.Columns.Add()
        m_objDtForDownGrid.Rows.Add()
    End Sub

    ''' <summary>
    ''' Returns the Func code of record index as a Relays value. Only indices 1 to 80 pass the test.
    ''' Relay(0) or Relay(81) shows a message box and returns Relays.NONE.
    ''' </summary>
    Default Public Overloads ReadOnly Property Relay(ByVal index As Integer) As Relays
        Get
            If Table_Version = 8 Then
                If index > 0 And index < 81 Then
                    Return CType(P_Relay_Layout_Ver8(index).Func, Relays)
                Else
                    MessageBox.Show("No relay number " & CStr(index))
                    Return Relays.NONE
                End If
            Else
                If index > 0 And index < 81 Then
                    Return CType(P_Relay_Layout(index).Func, Relays)
                Else
                    MessageBox.Show("No relay number " & CStr(index))
                    Return Relays.NONE
                End If
            End If
        End Get
    End Property

#Region "Identify and handle cards condition"
    ''' <summary>
    ''' Scans records 1 to 81 for a Func equal to number and stops at the first match. Record 0 is
    ''' never checked.
    ''' </summary>
    Public ReadOnly Property RelayExist(ByVal number As Integer) As Boolean
        Get
            If Table_Version = 8 Then
                For c As Integer = 1 To 81
                    If P_Relay_Layout_Ver8(c).Func = number Then Return True
                Next
            Else
                For c As Integer = 1 To 81
                    If P_Relay_Layout(c).Func = number Then Return True
                Next
            End If
            Return False
        End Get

    End Property

    ''' <summary>
    ''' Returns the index of the first record, from 1 up, whose Func equals number. Index 0 is never
    ''' scanned, so a result of 0 can only mean the function was not found.
    ''' </summary>
    Public ReadOnly Property RelayPlace(ByVal number As Integer) As Integer
        Get
            If Table_Version = 8 Then
                For c As Integer = 1 To 81
                    If P_Relay_Layout_Ver8(c).Func = number Then Return c
                Next
            Else
                For c As Integer = 1 To 81
                    If P_Relay_Layout(c).Func = number Then Return c
                Next
            End If
            Return 0
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Describes the lower grid as one centred column and one row, with m_objDtForDownGrid as its
    ''' data.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As DalnoMex.GridProperties
        Get
            Dim retVal As New GridProperties()
            retVal.TotalColumns = 1
            retVal.TotalRows = 1
            retVal.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
            retVal.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
            retVal.Data = m_objDtForDownGrid
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Hooks UpdateRelayStatus to two grid events: a cell click, and the current cell's dirty state
    ''' changing. Both selecting a row and starting an edit in it refresh the lower grid's card
    ''' type.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim RelayTableEventObjectGridClick As New TableGridEventsHandlerDefinition
        RelayTableEventObjectGridClick.GridEvent = DataGridViewEvents.CellClick
        RelayTableEventObjectGridClick.EventHandler = AddressOf UpdateRelayStatus
        RelayTableEventObjectGridClick.PerformActionInUpperLevel = False
        RelayTableEventObjectGridClick.ActionToPerform = Nothing
        TableGridEventListObject.Add(RelayTableEventObjectGridClick)

        Dim RelayTableEventObjectCellValueChanged As New TableGridEventsHandlerDefinition
        RelayTableEventObjectCellValueChanged.GridEvent = DataGridViewEvents.CurrentCellDirtyStateChanged
        RelayTableEventObjectCellValueChanged.EventHandler = AddressOf UpdateRelayStatus
        RelayTableEventObjectCellValueChanged.PerformActionInUpperLevel = False
        RelayTableEventObjectCellValueChanged.ActionToPerform = Nothing
        TableGridEventListObject.Add(RelayTableEventObjectCellValueChanged)
    End Sub

    ''' <summary>
    ''' Only version 8 data is transferred; for any other version the arrays keep whatever they
    ''' held.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Me.Table_Version = 8 Then CopyDataVer8(data_direction)
    End Sub

    ''' <summary>
    ''' Walks the table data one record at a time and converts Func, then Mode, of each record,
    ''' filling the array from element 0 upward. The loop never changes offset itself: it starts at
    ''' 1 and is passed to every call, so any advance happens inside ElementConverterA. Any
    ''' exception ends the transfer and shows a plain "error" box.
    ''' </summary>
    Private Sub CopyDataVer8(ByVal data_direction As DataDirection)
        Dim offset As Integer = 1
        Dim rec_indx As Integer = 0

        Try
            Dim rec_size As Integer = m_intTotalTableDataSize
            Dim one_record_size As Integer = Len(P_Relay_Layout_Ver8(1))

            ' The loop runs once for each record-sized step that starts within the data size. For
            ' example, a size of 7 with a step of 2 gives i = 1, 3, 5 and 7, which is four
            ' records.
            For i As Integer = 1 To rec_size Step one_record_size
                ElementConverterA(conv_buf, P_Relay_Layout_Ver8(rec_indx).Func, data_direction, offset)
                ElementConverterA(conv_buf, P_Relay_Layout_Ver8(rec_indx).Mode, data_direction, offset)
                rec_indx = rec_indx + 1
            Next
        Catch ex As Exception
            MsgBox("error")
        End Try
    End Sub

#Region "Down Grid"
    ''' <summary>
    ''' The edited row index is zero-based, so row 6 means relay 7. The card type is looked up, and
    ''' the lower grid is pushed through m_objUpdateLowerGridMethod only when the text differs from
    ''' the cell's current value. Repeated clicks within one card therefore cause no refresh.
    ''' Exceptions are shown with the table caption.
    ''' </summary>
    Private Sub UpdateRelayStatus(ByVal DownGridData As GridProperties)
        Dim relay_num As Integer = DownGridData.EditedCellRow
        Dim LowerGridDataNeedsToChange As New GridProperties()
        Dim CurrentElementCardTypeByWichLowerGridIsSeen As String

        Try
            CurrentElementCardTypeByWichLowerGridIsSeen = GetCardTypeByRelayNumber(relay_num + 1)
            If m_objDtForDownGrid.Rows(0)(0) <> CurrentElementCardTypeByWichLowerGridIsSeen Then
                m_objDtForDownGrid.Rows(0)(0) = CurrentElementCardTypeByWichLowerGridIsSeen
                LowerGridDataNeedsToChange.Data = m_objDtForDownGrid

                m_objUpdateLowerGridMethod.Invoke(LowerGridDataNeedsToChange)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, m_strTableCaption)
        End Try
    End Sub
#End Region

    '-------------------------------------------------------------------
    ' Identify relay card type and it's location by relay number 
    '-------------------------------------------------------------------
    Private Function GetCardTypeByRelayNumber(ByVal switch_number As Integer) As String
        ' start_relay_number stays 0 until the first existing slot is met, and that is how the
        ' first block is told apart. Card sets are visited in _RelaysCardInfo order and slots in
        ' array order. The first existing slot fixes a five-relay block from its card_location.
        ' Every later existing slot, in any set, moves the end up by five. The name returned is
        ' that of the card type whose slot first brings switch_number inside the range, as judged
        ' by CheckMinMaxValue. If no slot does, the function returns the not-available name.
        Dim start_relay_number, end_relay_number As Integer
        Dim OutPutCardType As Relay_Card_Info
        For Each tmpCardsSetup As Relay_Card_Info In _RelaysCardInfo
            OutPutCardType = tmpCardsSetup
            For i As Integer = 0 To OutPutCardType.status.Length - 1
                If OutPutCardType.status(i) = CARD_STATUS.EXIST Then
                    If start_relay_number = 0 Then
                        ' Location L covers relays L*5-4 to L*5. For example, location 2 gives 6
                        ' to 10, and the next existing slot raises the end to 15 without using its
                        ' own location.
                        start_relay_number = OutPutCardType.card_location(i) * 5 - 4
                        end_relay_number = OutPutCardType.card_location(i) * 5
                    Else
                        end_relay_number = end_relay_number + 5
                    End If
                    If CheckMinMaxValue(switch_number, start_relay_number, end_relay_number) Then
                        Return CStr(Language("RelayCardTypeNames_" & OutPutCardType.type.ToString))
                    End If
                End If
            Next
        Next
        Return CStr(Language("RelayCardTypeNames_NOT_AVIALBLE"))
    End Function

    ''' <summary>
    ''' Always uses the version 8 layout, whatever Table_Version is.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return DisplayDataGridVer8(dg_display)
    End Function
    ''' <summary>
    ''' Column 0 (the relay number) is read-only, and column 1 shows the function. In NEW_VENT mode
    ''' the three remaining columns become centred checkboxes with headers PP_R_Layout2 to
    ''' PP_R_Layout4. The lower grid cell is seeded with relay 1's card type so it matches the first
    ''' row before any click.
    ''' </summary>
    Private Function DisplayDataGridVer8(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.set_ColumnAlignment(0, DataGridViewContentAlignment.MiddleCenter)
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = CStr(Language("PP_R_Layout0"))
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = CStr(Language("PP_R_Layout1"))
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        If m_enumVentMode = VentMode.NEW_VENT Then
            ' In NEW_VENT mode SetRowsAndColsNum sets 5 columns, so c runs 2 to 4: one column per
            ' Mode bit.
            For c As Integer = 2 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns.Item(c).HeaderText = CStr(Language("PP_R_Layout" & CStr(c)))
                dg_display.set_ColumnPresentation(c, New DataGridViewCheckBoxCell)
                dg_display.set_ColumnAlignment(c, DataGridViewContentAlignment.MiddleCenter)
            Next
        End If
        m_objDtForDownGrid.Rows(0)(0) = GetCardTypeByRelayNumber(1)
        Return True
    End Function

    ''' <summary>
    ''' One row per relay, 1 to 80. NEW_VENT adds three Mode-bit columns to the number and function
    ''' columns.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 80
        If m_enumVentMode = VentMode.NEW_VENT Then
            m_intTableTotalColumns = 5
        Else
            m_intTableTotalColumns = 2
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version = 8 Then UpdateDataGridVer8(dg_table)
    End Sub
    ''' <summary>
    ''' Row r shows relay r + 1. Its function name comes through Relay, which reads the Ver8 array
    ''' because this routine runs only for version 8. In NEW_VENT mode, columns 2 to 4 show Mode
    ''' bits 0, 1 and 2 as 0 or 1. For example, Mode 5 (binary 101) shows 1, 0, 1.
    ''' </summary>
    Private Sub UpdateDataGridVer8(ByRef dg_table As datagridTable)
        For row As Integer = 0 To m_intTableTotalRows - 1
            dg_table.AddData(row + 1, row, 0)
            dg_table.AddData(GetRelayLanguageString(CInt(Relay(row + 1))), row, 1)

            If m_enumVentMode = VentMode.NEW_VENT Then
                dg_table.AddData(P_Relay_Layout_Ver8(row + 1).Mode And &H1, row, 2)
                ' The / operator yields a Double, so the masked bit is shown as 0 or 1 rather than
                ' 0 or 2.
                dg_table.AddData((P_Relay_Layout_Ver8(row + 1).Mode And &H2) / 2, row, 3)
                dg_table.AddData((P_Relay_Layout_Ver8(row + 1).Mode And &H4) / 4, row, 4)
            End If
        Next

        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Only version 8 edits are written back; AbortTransmit is left unchanged.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 8 Then UpdateStructVer8(dg_table, dg_display)
    End Sub

    ''' <summary>
    ''' The reverse of UpdateDataGridVer8: the three checkbox columns are packed back into Mode bits
    ''' 0, 1 and 2. For example, columns 2 and 4 checked gives 1 + 0 + 4 = 5. Outside NEW_VENT mode
    ''' the loop changes nothing.
    ''' </summary>
    Private Sub UpdateStructVer8(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim tmp_mode(2) As Byte
        P_Relay_Layout(0).Func = 10

        For row As Integer = 0 To m_intTableTotalRows - 1
            ' Column 1 shows the function's name, so Func keeps its loaded code.
            If m_enumVentMode = VentMode.NEW_VENT Then
                ' A column counts as checked only when its text is exactly "True"; any other
                ' value, including an empty cell, clears the bit.
                If dg_table(row, 2) = "True" Then
                    tmp_mode(0) = 1
                Else
                    tmp_mode(0) = 0
                End If
                If dg_table(row, 3) = "True" Then
                    tmp_mode(1) = 1
                Else
                    tmp_mode(1) = 0
                End If
                If dg_table(row, 4) = "True" Then
                    tmp_mode(2) = 1
                Else
                    tmp_mode(2) = 0
                End If
                P_Relay_Layout_Ver8(row + 1).Mode = CByte(tmp_mode(0) + (tmp_mode(1) * 2) + (tmp_mode(2) * 4))
            End If
        Next

    End Sub

    ''' <summary>
    ''' No per-cell validation is done for this table.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

    Private Sub convert_relays()
        For i As Integer = 0 To P_Relay_Layout.Length - 1
            If P_Relay_Layout(i).Func >= &H9 And P_Relay_Layout(i).Func <= &H20 Then
                P_Relay_Layout(i).Func += CByte(&H8)
            ElseIf P_Relay_Layout(i).Func >= &H21 Then
                P_Relay_Layout(i).Func += CByte(&H20)
            End If
        Next
    End Sub

    '-------------------------------------------------------------------------
    ' Convert the relays array into an array of strings. 
    '------------------------------------------------------------------------
    Public Function ToArray() As String()
        ' Flattens elements 0 to 80 of P_Relay_Layout into Func and Mode pairs: element c goes to
        ' positions 2c and 2c + 1, so element 3 fills 6 and 7. 81 pairs fill exactly the 162
        ' slots.
        Dim str(161) As String
        Dim i As Integer = 0

        For c As Integer = 0 To 80
            str(i) = CStr(P_Relay_Layout(c).Func)
            i += 1
            str(i) = CStr(P_Relay_Layout(c).Mode)
            i += 1
        Next
        Return str
    End Function

    ''' <summary>
    ''' Copies the functions of relays 1 to 80 to the same indices of relay_array. The caller's
    ''' array needs index 80, and its index 0 is left as it was.
    ''' </summary>
    Public Overrides Sub UpdateRelayArray(ByRef relay_array() As Object)
        For c As Integer = 1 To 80
            relay_array(c) = Relay(c)
        Next
    End Sub

End Class

''' <summary>
''' Analog input table for one or two input cards. Each input stores a sensor code byte. The combo
''' lists show localized names built from the two card lists, and code translation keeps each card's
''' list separate.
''' </summary>
Public Class AnalogSensors
    Inherits SolnoLio.cPlatinumTable
    ''' <summary>
    ''' A field rather than a constant. Field initializers run in declaration order, so
    ''' analog_sensors gets 12 elements when the object is built.
    ''' </summary>
    Private ARRAY_SIZE As Short = 12

    Private analog_sensors(ARRAY_SIZE - 1) As Byte
    ''' <summary>
    ''' The highest code index offered in the one-card combo list: 14 covers the 15 card 1 names.
    ''' InitializeTable raises it by 9 for two cards and by 1 for version 70.
    ''' </summary>
    Private NOF_SENSORS As Short = 14
    ''' <summary>
    ''' A 1-based Collection keyed by position strings. Positions 1 to 15 hold card 1's names and
    ''' positions 16 to 30 hold card 2's, with keys "0" to "14" and "15" to "29".
    ''' </summary>
    Private m_strListSensorsNames As New Collection
    ''' <summary>
    ''' With one card, list index equals the stored code: 0 is None, 1 to 9 are Temperature1 to
    ''' Temperature9, and 10 to 14 are the shared humidity, breaker and vent entries.
    ''' </summary>
    Private CARD_1_SENORS As String() = {AnalogSensorsCodes.None.ToString, AnalogSensorsCodes.Temperature1.ToString, _
                                        AnalogSensorsCodes.Temperature2.ToString, AnalogSensorsCodes.Temperature3.ToString, _
                                        AnalogSensorsCodes.Temperature4.ToString, AnalogSensorsCodes.Temperature5.ToString, _
                                        AnalogSensorsCodes.Temperature6.ToString, AnalogSensorsCodes.Temperature7.ToString, _
                                        AnalogSensorsCodes.Temperature8.ToString, AnalogSensorsCodes.Temperature9.ToString, _
                                        AnalogSensorsCodes.HumidityIn.ToString, AnalogSensorsCodes.HumidityOut.ToString, _
                                        AnalogSensorsCodes.CircuitBreaker.ToString, AnalogSensorsCodes.VentPosition1.ToString, _
                                        AnalogSensorsCodes.VentPosition2.ToString}

    ''' <summary>
    ''' Card 2's list, in the same order as card 1's. UpdateStructVer6 stores Temperature10 to
    ''' Temperature18 as codes 10 to 18, and the shared entries as 19 to 23.
    ''' </summary>
    Private CARD_2_SENORS As String() = {AnalogSensorsCodes.None.ToString, AnalogSensorsCodes.Temperature10.ToString, _
                                AnalogSensorsCodes.Temperature11.ToString, AnalogSensorsCodes.Temperature12.ToString, _
                                AnalogSensorsCodes.Temperature13.ToString, AnalogSensorsCodes.Temperature14.ToString, _
                                AnalogSensorsCodes.Temperature15.ToString, AnalogSensorsCodes.Temperature16.ToString, _
                                AnalogSensorsCodes.Temperature17.ToString, AnalogSensorsCodes.Temperature18.ToString, _
                                AnalogSensorsCodes.HumidityIn.ToString, AnalogSensorsCodes.HumidityOut.ToString, _
                                AnalogSensorsCodes.CircuitBreaker.ToString, AnalogSensorsCodes.VentPosition1.ToString, _
                                AnalogSensorsCodes.VentPosition2.ToString}

    ''' <summary>
    ''' Only the command ID is set here. Sizes and names depend on the card count and are set in
    ''' InitializeTable, after the base class has run.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = &H33
    End Sub

    ''' <summary>
    ''' Returns the raw byte with no range check. An index outside the array raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default Public Overloads ReadOnly Property Sensor(ByVal index As Integer) As Byte
        Get
            Return analog_sensors(index)
        End Get
    End Property

    ''' <summary>
    ''' The name collection is cleared before it is refilled, because Collection.Add throws on a
    ''' duplicate key. Without the clear, a second initialization would fail.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strListSensorsNames.Clear()

        For index As Integer = 0 To CARD_1_SENORS.Length - 1
            m_strListSensorsNames.Add(Language("AnalogSensor_" & CARD_1_SENORS(index).ToString), index.ToString)
        Next

        For index As Integer = 0 To CARD_2_SENORS.Length - 1
            ' Keys continue after card 1's length, so card 2's keys run from "15" and never
            ' collide with card 1's.
            m_strListSensorsNames.Add(Language("AnalogSensor_" & CARD_2_SENORS(index).ToString), (CARD_1_SENORS.Length + index).ToString)
        Next

        ' Two cards add nine codes (Temperature10 to Temperature18), giving 23. ReDim without
        ' Preserve gives 23 elements and clears any earlier values.
        If _NofAnalogInputCards = 2 Then
            NOF_SENSORS += 9
            ARRAY_SIZE *= 2
            ReDim analog_sensors(NOF_SENSORS - 1)
        End If

        ' Raises both counts by one. For a single card, this widens the combo list loop in
        ' DisplayDataGridVer6 by one entry.
        If Table_Version = 70 Then
            NOF_SENSORS += 1S
            ARRAY_SIZE += 1S
        End If
        _ShowColumnsHeader = True
        m_strTableName = "TableName_AnalogSensors"
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version >= 6 Then CopyDataVer6(data_direction)
    End Sub
    ''' <summary>
    ''' Converts every element in index order, passing the same offset variable on each call. The
    ''' number of elements is the array's current length: 12, or 23 after a two-card ReDim.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)
        Dim offset As Integer = 1
        For i As Integer = 1 To analog_sensors.Length
            ElementConverterA(conv_buf, analog_sensors(i - 1), data_direction, offset)
        Next

    End Sub

    ''' <summary>
    ''' For versions below 6 no Return is reached, so the function returns its default, False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version >= 6 Then
            Return DisplayDataGridVer6(dg_display)
        Else

        End If
    End Function

    ''' <summary>
    ''' Column 1 becomes a combo box. With one card, every row gets Collection positions 1 to
    ''' NOF_SENSORS + 1. With two cards, the first half of the rows gets card 1's 15 names and the
    ''' second half gets card 2's. For example, 22 rows split into rows 0 to 10 and 11 to 21.
    ''' </summary>
    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean
        Dim row, i As Integer

        Dim count As Short = 0
        dg_display.set_ColumnAlignment(0, DataGridViewContentAlignment.MiddleCenter)
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("PP_In").ToString
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("PP_Analog_Input").ToString
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.set_ColumnPresentation(1, New DataGridViewComboBoxCell)

        If _NofAnalogInputCards = 1 Then
            For row = 0 To m_intTableTotalRows - 1
                ' The bound is inclusive. With NOF_SENSORS at 14, this adds 15 names, the whole of
                ' card 1's list.
                For i = 0 To NOF_SENSORS
                    dg_display.set_ComboCellList(row, 1, m_strListSensorsNames(i + 1).ToString)
                Next
            Next
        Else
            For row = 0 To m_intTableTotalRows / 2 - 1
                For i = 0 To CARD_1_SENORS.Length - 1
                    dg_display.set_ComboCellList(row, 1, m_strListSensorsNames(i + 1).ToString)
                Next
            Next

            ' The second half starts where the first ended; with 22 rows, that is row 11.
            For row = m_intTableTotalRows / 2 To m_intTableTotalRows - 1
                For i = 0 To CARD_2_SENORS.Length - 1
                    dg_display.set_ComboCellList(row, 1, m_strListSensorsNames(i + CARD_1_SENORS.Length + 1).ToString)
                Next
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' 11 inputs per card, so two cards give 22 rows. The columns are the input number and the
    ''' chosen sensor.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version >= 6 Then
            m_intTableTotalRows = 11
            m_intTableTotalColumns = 2
        End If
        If _NofAnalogInputCards = 2 Then m_intTableTotalRows *= 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version >= 6 Then
            UpdateDataGridVer6(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)
        Dim count As Short = 0
        For row As Integer = 0 To m_intTableTotalRows - 1
            dg_table.AddData(row + 1, row, 0)
            ' Worked examples. Code 19 in a first-half row gives count -9 and position 19 + 1 - 9
            ' = 11, which is card 1's HumidityIn. Code 10 in a second-half row gives count -9 + 15
            ' = 6 and position 17, which is card 2's Temperature10.
            If _NofAnalogInputCards = 2 And analog_sensors(row + 1) >= 10 And analog_sensors(row + 1) > 0 Then
                count = -9
                If row > (m_intTableTotalRows / 2 - 1) Then count = CShort(count + CARD_1_SENORS.Length)
            End If
            ' Row r shows element r + 1. The +1 on the code turns code 0 into Collection
            ' position 1, the first card's None. With two cards, codes 10 and up are moved
            ' back to their list index within the row's card.
            dg_table.AddData(m_strListSensorsNames(CInt(analog_sensors(row + 1) + 1 + count)).ToString, row, 1)
            ' Reset so the next row starts with no shift.
            count = 0
        Next
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version >= 6 Then UpdateStructVer6(dg_table, dg_display)
    End Sub
    ''' <summary>
    ''' The reverse of UpdateDataGridVer6. With one card, the combo value is stored as is. With two
    ''' cards, first-half values above 9 and second-half values above 0 are raised by 9. For
    ''' example, index 10 (HumidityIn) on either card stores 19, and Temperature10 (index 1 on card
    ''' 2) stores 10. The result goes to element row + 1.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim code As Byte
        For row As Integer = 0 To m_intTableTotalRows - 1
            If _NofAnalogInputCards = 2 Then
                code = CByte(dg_display.Item(row, 1))
                If row <= (m_intTableTotalRows / 2 - 1) And code > 9 Then code = CByte(code + 9)
                If row > (m_intTableTotalRows / 2 - 1) And code > 0 Then code = CByte(code + 9)
                analog_sensors(row + 1) = code
            Else
                analog_sensors(row + 1) = CByte(dg_display.Item(row, 1))
            End If
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    '-------------------------------------------------------------------
    ' Convert the sensors array into an array of strings. 
    '-------------------------------------------------------------------
    Public Function ToArray() As String()
        ' One string per element, taken from the start of the array.
        Dim str(analog_sensors.Length - 1) As String
        Dim i As Integer = 0

        For c As Integer = 0 To analog_sensors.Length - 1
            str(c) = CStr(analog_sensors(c))
        Next
        Return str
    End Function


End Class

''' <summary>
''' Digital input table for versions 6 and 70. It holds nine code bytes, of which rows 1 to 8 of the
''' grid show elements 1 to 8.
''' </summary>
Public Class DigitalSensors
    Inherits SolnoLio.cPlatinumTable
    Private Const ARRAY_SIZE As Short = 9

    Private digital_sensors(ARRAY_SIZE - 1) As Byte

    Public Sub New()
        m_intTableCommandID = &H34
        _ShowColumnsHeader = True
    End Sub

    ''' <summary>
    ''' Only indices 1 to 8 are served; any other index, including 0, shows a message box and
    ''' returns 0.
    ''' </summary>
    Default Public Overloads ReadOnly Property Sensor(ByVal index As Integer) As Object
        Get
            If index >= 1 And index <= ARRAY_SIZE - 1 Then
                Return digital_sensors(index)
            Else
                MessageBox.Show("No sensor " & CStr(index))
                Return 0
            End If
        End Get
    End Property


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 6 Or Table_Version = 70 Then CopyDataVer6(data_direction)
    End Sub

    ''' <summary>
    ''' Unlike the other tables, each element gets its own explicit offset, i + 1: element 0 at 1
    ''' through element 8 at 9.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)
        For i As Integer = 0 To ARRAY_SIZE - 1
            ElementConverter(conv_buf, digital_sensors(i), data_direction, i + 1)
        Next
    End Sub

    ''' <summary>
    ''' For versions other than 6 and 70 no Return is reached, so the function returns False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 6 Or Table_Version = 70 Then
            Return DisplayDataGridVer6(dg_display)
        Else

        End If
    End Function
    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean
        Dim row As Integer
        Dim sens As DigitalSensorsCodes
        ' The highest enum value listed is 12, or 13 on version 70.
        Dim tmp_max_code_value As Short = 12

        If Table_Version = 70 Then tmp_max_code_value += 1S

        dg_display.set_ColumnAlignment(0, DataGridViewContentAlignment.MiddleCenter)
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("PP_In").ToString
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("PP_in_fun").ToString
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        dg_display.set_ColumnPresentation(1, New DataGridViewComboBoxCell)

        ' Every row gets the same list, from None up to the version's maximum code. The Do
        ' loop always adds at least None.
        For row = 0 To m_intTableTotalRows - 1
            sens = DigitalSensorsCodes.None
            Do
                dg_display.set_ComboCellList(row, 1, Language("DigitalSensorsCodes_" & sens.ToString))
                sens += 1
            Loop While sens <= tmp_max_code_value
        Next
        Return True
    End Function
    ''' <summary>
    ''' Eight inputs, each with its number and function. Other versions leave the grid size
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 6 Or Table_Version = 70 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 8
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 6 Or Table_Version = 70 Then UpdateDataGridVer6(dg_table)
    End Sub
    ''' <summary>
    ''' Row r shows input r + 1 and the localized name of its code. It uses the same
    ''' "DigitalSensorsCodes_" key as the combo entries, so the cell text matches one of them.
    ''' </summary>
    Private Sub UpdateDataGridVer6(ByRef dg_table As datagridTable)
        For row As Integer = 0 To m_intTableTotalRows - 1
            dg_table.AddData(row + 1, row, 0)
            dg_table.AddData(Language("DigitalSensorsCodes_" & CType(digital_sensors(row + 1), DigitalSensorsCodes).ToString), row, 1)
        Next

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 6 Or Table_Version = 70 Then UpdateStructVer6(dg_table, dg_display)
    End Sub

    ''' <summary>
    ''' The value from column 1 is converted to a byte and stored in element row + 1; element 0 is
    ''' not touched.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        For row As Integer = 0 To m_intTableTotalRows - 1
            digital_sensors(row + 1) = CByte(dg_display.Item(row, 1))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    '-------------------------------------------------------------------
    ' Convert the sensors array into an array of strings. 
    '-------------------------------------------------------------------
    Public Function ToArray() As String()
        ' Produces all nine elements as strings, element 0 first.
        Dim str(ARRAY_SIZE - 1) As String
        Dim i As Integer = 0

        For c As Integer = 0 To ARRAY_SIZE - 1
            str(c) = CStr(digital_sensors(c))
        Next
        Return str
    End Function

End Class
