' Moves the system-parameter structure to and from a conversion buffer, keeps the device manager's
' relay-to-IO links in step with each relay's device address, and prepares the two-column grid
' that shows these parameters. Each public override reads Table_Version and hands off to a
' version-specific routine. For copying and display, version 1 has its own routines and every
' other version uses the Ver2 ones. The structure-to-table conversion instead splits versions 1, 2
' and later, then chooses by SmartType. The copy routines share conv_buf and
' m_structSystemParameters, while the display routines rely on combo_rows and the relay count per
' SmartType to shape the grid.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports DalnoMex
Imports DalnoMex.Utilities
Imports DeviceManager
Partial Public Class SystemParameters
    Inherits cSmartTable

    ''' <summary>
    ''' Version 1 gets its own layout; any other value, including versions above 2, falls through to
    ''' the Ver2 layout.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else
                CopyDataVer2(data_direction)

        End Select

    End Sub

    ''' <summary>
    ''' Transfers, in one fixed order used for both directions, a device address per relay and then
    ''' every single-size parameter field. Because reading and writing share this sequence,
    ''' inserting or reordering a call changes both at once. Along the way it keeps the device
    ''' manager's IO links matching the relay addresses.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        ' Holds one relay's device address across the converter call and the device manager calls.
        ' Only the structure-to-table branch loads it from the structure before the converter
        ' call.
        Dim int_curr_dev_id As Integer
        ' Every element in this routine is converted with size 1.
        Dim value_size As Integer = 1

        ' One pass per entry in the structure's Relays array.
        For i As Int16 = 0 To m_structSystemParameters.Relays.Length - 1
            If data_direction = DataDirection.FromStructureToTable Then
                int_curr_dev_id = m_structSystemParameters.Relays(i).DeviceID.Addr
            End If
            ' IO numbers are only assigned when filling the structure; in the other direction the
            ' existing IONumber is used. Index 0 becomes IO 1, and index 3 becomes IO 4.
            If data_direction = DataDirection.FromTableToStructure Then
                m_structSystemParameters.Relays(i).IONumber = i + 1
            End If
            ElementConverterA(conv_buf, int_curr_dev_id, data_direction, value_size)

            ' A relay whose address is NOT_EXIST_IO has its IO detached from any device, and this
            ' happens in both directions.
            If int_curr_dev_id = NOT_EXIST_IO Then m_objDeviceManager.DisconnectIOFromDevice(m_structSystemParameters.Relays(i).IONumber)
            ' The address must be stored before the connect call below, because that call reads
            ' the address from the structure, not from the local value.
            If data_direction = DataDirection.FromTableToStructure Then
                ' are updating the structure.
                m_structSystemParameters.Relays(i).DeviceID.Addr = int_curr_dev_id
            End If
            ' Any other address links the device to this relay's IO number and IOState, so after
            ' each pass the device manager matches the relay's address.
            If int_curr_dev_id <> NOT_EXIST_IO Then
                ' Connect DEvice to IO
                m_objDeviceManager.ConnectDeviceToIO(m_structSystemParameters.Relays(i).DeviceID.Addr, m_structSystemParameters.Relays(i).IONumber, m_structSystemParameters.Relays(i).IOState)
            End If
        Next

        ' After the relays come the two-element Curt_1 and Curt_2 arrays, each element converted
        ' on its own.
        ElementConverterA(conv_buf, m_structSystemParameters.Curt_1(0), data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Curt_1(1), data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Curt_2(0), data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Curt_2(1), data_direction, value_size)

        ' The clock goes as four one-size elements, Dummy included, so it takes four places in the
        ' sequence.
        ElementConverterA(conv_buf, m_structSystemParameters.Sys_Clock.Hour, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Sys_Clock.Minute, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Sys_Clock.Second, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Sys_Clock.Dummy, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Empty_House, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Allow_Natural, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Ana_Output1, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Ana_Output2, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Temp_Curve, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Max_Relay_Number, data_direction, value_size)

        ElementConverterA(conv_buf, m_structSystemParameters.Temp3_In_Out, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Dig_In_2, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Pot, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Cal_Steps, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Unit, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.BaudRate, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.History_Res, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Tunnel_Fan, data_direction, value_size)

    End Sub

    ''' <summary>
    ''' Runs the same sequence as CopyDataVer1, relay loop included, with Var_Fan_By and Temp_Unit
    ''' appended at the end. The shared prefix keeps the earlier fields in the same order as version
    ''' 1.
    ''' </summary>
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)

        Dim int_curr_dev_id As Integer
        Dim value_size As Integer = 1

        For i As Int16 = 0 To m_structSystemParameters.Relays.Length - 1
            If data_direction = DataDirection.FromStructureToTable Then
                int_curr_dev_id = m_structSystemParameters.Relays(i).DeviceID.Addr
            End If
            If data_direction = DataDirection.FromTableToStructure Then
                m_structSystemParameters.Relays(i).IONumber = i + 1
            End If
            ElementConverterA(conv_buf, int_curr_dev_id, data_direction, value_size)

            ' As in version 1, a NOT_EXIST_IO address disconnects the IO. Otherwise the address is
            ' stored before ConnectDeviceToIO reads it from the structure.
            If int_curr_dev_id = NOT_EXIST_IO Then m_objDeviceManager.DisconnectIOFromDevice(m_structSystemParameters.Relays(i).IONumber)
            If data_direction = DataDirection.FromTableToStructure Then
                ' are updating the structure.
                m_structSystemParameters.Relays(i).DeviceID.Addr = int_curr_dev_id
            End If
            If int_curr_dev_id <> NOT_EXIST_IO Then
                ' Connect DEvice to IO
                m_objDeviceManager.ConnectDeviceToIO(m_structSystemParameters.Relays(i).DeviceID.Addr, m_structSystemParameters.Relays(i).IONumber, m_structSystemParameters.Relays(i).IOState)
            End If
        Next


        ElementConverterA(conv_buf, m_structSystemParameters.Curt_1(0), data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Curt_1(1), data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Curt_2(0), data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Curt_2(1), data_direction, value_size)

        ElementConverterA(conv_buf, m_structSystemParameters.Sys_Clock.Hour, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Sys_Clock.Minute, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Sys_Clock.Second, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Sys_Clock.Dummy, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Empty_House, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Allow_Natural, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Ana_Output1, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Ana_Output2, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Temp_Curve, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Max_Relay_Number, data_direction, value_size)

        ElementConverterA(conv_buf, m_structSystemParameters.Temp3_In_Out, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Dig_In_2, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Pot, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Cal_Steps, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Unit, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.BaudRate, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.History_Res, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Tunnel_Fan, data_direction, value_size)
        ' These two fields exist only in this version's sequence and must stay after Tunnel_Fan so
        ' the earlier fields keep the places they have in version 1.
        ElementConverterA(conv_buf, m_structSystemParameters.Var_Fan_By, data_direction, value_size)
        ElementConverterA(conv_buf, m_structSystemParameters.Temp_Unit, data_direction, value_size)

    End Sub


    ''' <summary>
    ''' This function  PrepareGridForDisplay. as part of the cTableToDisplay.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Version 1 uses its own read-only row numbers; every other version uses the Ver2 routine.
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else
                Return DisplayDataGridVer2(dg_display)
        End Select

    End Function

    ''' <summary>
    ''' Sets column alignment and locks the name column. Each row listed in combo_rows becomes a
    ''' drop-down in column 1 filled with nof_combo_rows choices. Two value cells are then locked,
    ''' picked by the relay count of the current SmartType. Always returns True.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        Dim byte_index As Byte
        Dim combo_ref As combo_def
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Each combo_def names its grid row. Its choices come from combo_values when present,
        ' otherwise from language texts.
        For byte_index = 0 To combo_rows.Count - 1
            combo_ref = combo_rows(byte_index)
            dg_display.CellPresentation(combo_ref.grid_row, 1) = New DataGridViewComboBoxCell
            For i As Integer = 0 To combo_ref.nof_combo_rows - 1
                If combo_ref.combo_values IsNot Nothing Then
                    Dim strTypeName As String = combo_ref.combo_values.GetType.Name
                    ' Test for "SortedList" before "List", because the name "SortedList" also
                    ' contains "List" and would otherwise be indexed as a plain list rather than
                    ' through its values. A combo_values list whose type name has neither word adds no choices.
                    If strTypeName.Contains("SortedList") Then
                        dg_display.ComboCellList(combo_ref.grid_row, 1) = combo_ref.combo_values.values(i)
                    ElseIf strTypeName.Contains("List") Then
                        dg_display.ComboCellList(combo_ref.grid_row, 1) = combo_ref.combo_values(i)
                    End If
                Else
                    ' With no combo_values list, each choice is a language text whose key is the row name
                    ' followed by the choice index, from 0 up to nof_combo_rows - 1.
                    dg_display.ComboCellList(combo_ref.grid_row, 1) = Language(combo_ref.name & CStr(i))
                End If
            Next
        Next
        ' The relay count decides which two value rows are locked: 4 relays lock rows 10 and 11, 8
        ' lock rows 17 and 18, and 10 lock rows 19 and 20. Any other count locks none.
        Select Case m_listIntNOFRelayForType(m_enumSmartType)
            Case 4
                dg_display.TheDataGrid.Rows(10).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(11).Cells(1).ReadOnly = True
            Case 8
                dg_display.TheDataGrid.Rows(17).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(18).Cells(1).ReadOnly = True
            Case 10
                dg_display.TheDataGrid.Rows(19).Cells(1).ReadOnly = True
                dg_display.TheDataGrid.Rows(20).Cells(1).ReadOnly = True
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Builds the grid as DisplayDataGridVer1 does; only the locked row numbers differ.
    ''' </summary>
    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean

        Dim byte_index As Byte
        Dim combo_ref As combo_def
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Each combo_def names its grid row. Its choices come from combo_values when present,
        ' otherwise from language texts keyed by name and index.
        For byte_index = 0 To combo_rows.Count - 1
            combo_ref = combo_rows(byte_index)
            dg_display.CellPresentation(combo_ref.grid_row, 1) = New DataGridViewComboBoxCell
            For i As Integer = 0 To combo_ref.nof_combo_rows - 1
                If combo_ref.combo_values IsNot Nothing Then
                    Dim strTypeName As String = combo_ref.combo_values.GetType.Name
                    If strTypeName.Contains("SortedList") Then
                        dg_display.ComboCellList(combo_ref.grid_row, 1) = combo_ref.combo_values.values(i)
                    ElseIf strTypeName.Contains("List") Then
                        dg_display.ComboCellList(combo_ref.grid_row, 1) = combo_ref.combo_values(i)
                    End If
                Else
                    dg_display.ComboCellList(combo_ref.grid_row, 1) = Language(combo_ref.name & CStr(i))
                End If
            Next
        Next
        ' For versions other than 1, each locked pair sits one row lower than in version 1: 4
        ' relays lock rows 11 and 12, 8 lock rows 18 and 19, and 10 lock rows 20 and 21. Other
        ' relay counts lock nothing.
        Select Case m_listIntNOFRelayForType(m_enumSmartType)
            Case 4 ' Smart 4
                Select Case Table_Version
                    Case 1
                        dg_display.TheDataGrid.Rows(10).Cells(1).ReadOnly = True
                        dg_display.TheDataGrid.Rows(11).Cells(1).ReadOnly = True
                    Case Else
                        dg_display.TheDataGrid.Rows(11).Cells(1).ReadOnly = True
                        dg_display.TheDataGrid.Rows(12).Cells(1).ReadOnly = True
                End Select
            Case 8  ' Smart 8 
                Select Case Table_Version
                    Case 1
                        dg_display.TheDataGrid.Rows(17).Cells(1).ReadOnly = True
                        dg_display.TheDataGrid.Rows(18).Cells(1).ReadOnly = True
                    Case Else
                        dg_display.TheDataGrid.Rows(18).Cells(1).ReadOnly = True
                        dg_display.TheDataGrid.Rows(19).Cells(1).ReadOnly = True
                End Select
            Case 10 ' Smart 10 
                Select Case Table_Version
                    Case 1
                        dg_display.TheDataGrid.Rows(19).Cells(1).ReadOnly = True
                        dg_display.TheDataGrid.Rows(20).Cells(1).ReadOnly = True
                    Case Else
                        dg_display.TheDataGrid.Rows(20).Cells(1).ReadOnly = True
                        dg_display.TheDataGrid.Rows(21).Cells(1).ReadOnly = True
                End Select
        End Select

        Return True
    End Function


    ''' <summary>
    ''' The table holds 5 columns, of which only the first 2 are shown; the display routines align
    ''' and fill just columns 0 and 1.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2

    End Sub

    ''' <summary>
    ''' Unlike CopyData, this splits versions three ways: 1, 2, and anything higher. Within each
    ''' version, Smart_4 and Smart_8 share one update routine, and every other SmartType uses the
    ''' general one.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                Select Case m_enumSmartType
                    Case SmartType.Smart_4, SmartType.Smart_8
                        UpdateDataGridSmart_4(dg_table)
                    Case Else
                        UpdateDataGridSmart(dg_table)
                End Select
            Case 2
                Select Case m_enumSmartType
                    Case SmartType.Smart_4, SmartType.Smart_8
                        UpdateDataGridSmart_4_Ver_2(dg_table)
                    Case Else
                        UpdateDataGridSmart_Ver_2(dg_table)
                End Select
            Case Else
                Select Case m_enumSmartType
                    Case SmartType.Smart_4, SmartType.Smart_8
                        UpdateDataGridSmart_4_Ver_3(dg_table)
                    Case Else
                        UpdateDataGridSmart_Ver_3(dg_table)
                End Select
        End Select
        ' The total row count is taken from m_intRowIndex after the chosen update routine has run,
        ' so this must follow that call.
        m_intTableTotalRows = m_intRowIndex ' of the existing table inside the cTable class
        ' Help data is refreshed last, after the table's rows and total are set.
        UpdateHelpArray(dg_table)

    End Sub


End Class
