' Shows a controller's curtain and attic settings as a grid and writes the user's edits back into
' the same settings structure. CopyData moves m_structSysCurtain to and from conv_buf in a fixed
' field order. ConvertDataFromStructureToDataTable fills the table rows for either the precision
' or the standard layout, chosen by m_enumVentMode, and records header, combo and one-decimal rows
' in three lists. PrepareGridForDisplay then reads those lists to style the grid, so conversion
' must run before it. UpdateStruct reads edited values back by the key strings the conversion
' wrote, using the same mode test.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The table has a label column and a value column; hidden columns carry each row's field key and
''' row number so edits can be matched back to structure fields.
''' </summary>
Public Class Sys_VentAndCurtainLevels
    Inherits cPlatinumTable
    ''' <summary>
    ''' The one settings value that CopyData, ConvertData* and UpdateStruct* all read and write.
    ''' </summary>
    Public m_structSysCurtain As Sys_CurtainsSetup
    Protected header_rows() As Byte
    ''' <summary>
    ''' Row numbers of section heading rows, inserted during conversion and read by
    ''' PrepareGridForDisplay to style them as headers.
    ''' </summary>
    Protected header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Entries added by Utilities.define_grid_cell_combo during conversion; PrepareGridForDisplay
    ''' treats each one as a combo_def holding a name, a grid row and an item count.
    ''' </summary>
    Protected combo_rows As New List(Of Object)
    ''' <summary>
    ''' Rows whose value is a temperature, given a one-decimal display format by
    ''' PrepareGridForDisplay.
    ''' </summary>
    Protected Decimal_rows As New List(Of Object)

    ''' <summary>
    ''' Sets command ID 110, hides the column header row and leaves the table name empty.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 110
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    ''' <summary>
    ''' Adds nothing to the base setup; an override that changes settings must make the base call
    ''' first.
    ''' </summary>
    Public Overloads Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        'Important:  Call base function InitializeTable BEFORE changing any of the setings 'that were set in base InitializeTable function!!

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

    End Sub
    ''' <summary>
    ''' Of the five columns, only the label and value columns are shown. The conversion writes
    ''' columns 2 and 3 (key and row number) and never writes column 4. Both layouts use exactly 13
    ''' rows.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
        m_intTableTotalRows = 13
    End Sub
    ''' <summary>
    ''' Both directions share one running index, so the call order is the buffer layout. Moving,
    ''' adding or removing a call shifts every later field, and all 17 fields are copied whichever
    ''' vent mode is active.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        'Inlet2_Day, TR_Curt_Stop_Fan , Curt_Stop_Fan , Attic_To_Time , Attic_From_Time,MaxTempForAttic,AtticMinTemp   are enduser preccision data 
        Dim index As Integer = 1
        ' index starts at 1, not 0, and is handed to every call in turn.
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Step_Size, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curtain_Step, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Stage_Delay, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.CurtRelayLock, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_To_Level, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Level, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Calib, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Attic_Stop_Fan, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Power_Up_Calib, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.dummy, data_direction, index)

        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Inlet2_Day, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.TR_Curt_Stop_Fan, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.Curt_Stop_Fan, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.AtticFromTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.AtticToTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.AtticMinTemp, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_structSysCurtain.MaxTempForAttic, data_direction, index)

    End Sub

    ''' <summary>
    ''' Styles the grid from the lists built during conversion. Column 0 is left-aligned and
    ''' read-only; column 1 is centred and editable. Returns True in every case.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim inx As Integer
        Dim the_combo As combo_def
        ' The cells are turned into combo cells first, in a separate pass, so every combo row
        ' already has a combo cell before any list items are added in the next pass.
        For inx = 0 To combo_rows.Count - 1
            the_combo = combo_rows(inx)
            dg_display.CellPresentation(the_combo.grid_row, 1) = New DataGridViewComboBoxCell
        Next
        For inx = 0 To combo_rows.Count - 1
            the_combo = combo_rows(inx)
            Dim relay As New Relays
            relay = Relays.NONE
            ' i runs from 0 through nof_combo_rows inclusive. A combo with nof_combo_rows 1
            ' therefore looks up name&"0" and name&"1", for example PP_Yes_No0 and PP_Yes_No1.
            For i As Integer = 0 To the_combo.nof_combo_rows
                ' The relay combo is built from enum values instead of language keys. Setting i
                ' past its bound ends the inner loop after one call, so the list is not appended
                ' again for each i.
                If the_combo.name = "RelayCode_" Then
                    SetAtticStopFanDeviceCombo(the_combo.grid_row, dg_display)
                    i = the_combo.nof_combo_rows + 1
                Else  'all other combos
                    ' Keys with no translation return an empty string and are skipped, so the list
                    ' holds only translated entries in index order.
                    If Language(the_combo.name + CStr(i)) <> "" Then
                        dg_display.ComboCellList(the_combo.grid_row, 1) = Language(the_combo.name + CStr(i))
                    End If
                End If
            Next
        Next
        ' Only column 0 of each heading row is styled as a header.
        For inx = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(inx), 0)
        Next
        ' Temperature rows show one decimal, so a value of 21.25 is displayed as 21.3.
        For inx = 0 To Decimal_rows.Count - 1
            dg_display.CellFormat(Decimal_rows(inx), 1) = "{0:0.0}"
        Next
        Return True
    End Function
    ''' <summary>
    ''' Mode 0 selects the precision layout and any other value selects the standard layout.
    ''' UpdateStruct makes the same test, so it reads back the same keys that were written here.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If (Me.m_enumVentMode = 0) Then 'precision
            ConvertDataPrecision(dg_table)
        Else
            ConvertDataStandard(dg_table)
        End If
    End Sub
    ''' <summary>
    ''' Each block writes the translated label to column 0, the value to column 1, the key to column
    ''' 2 and the row number to column 3, then advances cur_row. The blocks give rows 0 to 12:
    ''' header, six curtain rows, header, five attic rows.
    ''' </summary>
    Private Sub ConvertDataStandard(ByRef dg_table As datagridTable)
        Dim i As Integer = 0
        Dim cur_row As Integer = 0
        Dim cur_header As Integer = 0
        Dim cur_decimal As Integer = 0

        With dg_table
            ' A heading row has a label and a blank value and no key, so UpdateStructStandard
            ' never reads it.
            header_rows_list.Insert(Utilities.increase(cur_header), cur_row)
            .item(cur_row, 0) = Language("Sys_Param_Curtains_Header")
            .item(Utilities.increase(cur_row), 1) = ""

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Step_Size")
            .item(cur_row, 1) = m_structSysCurtain.Step_Size
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Step_Size"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            .item(cur_row, 1) = m_structSysCurtain.Curtain_Step
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Stage_Delay")
            .item(cur_row, 1) = m_structSysCurtain.Stage_Delay
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Stage_Delay"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            .item(cur_row, 1) = m_structSysCurtain.TR_Curt_Stop_Fan
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
            .item(cur_row, 1) = m_structSysCurtain.Curt_Stop_Fan
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Curt_Stop_Fan"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            ' The value cell shows translated text, PP_Yes_No followed by the stored byte. Column
            ' 3 is set before the row advances because define_grid_cell_combo also needs the
            ' current row number.
            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.CurtRelayLock")
            .item(cur_row, 1) = Language("PP_Yes_No" & CStr(m_structSysCurtain.CurtRelayLock))
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.CurtRelayLock"
            .item(cur_row, 3) = cur_row
            Utilities.define_grid_cell_combo(Utilities.increase(cur_row), 1, "PP_Yes_No", combo_rows)

            header_rows_list.Insert(Utilities.increase(cur_header), cur_row)
            .item(cur_row, 0) = Language("Sys_Param_Attic_Header")
            .item(Utilities.increase(cur_row), 1) = ""

            ' The temperature is converted with TempToView for display and recorded as a decimal
            ' row. UpdateStruct reverses the conversion with TempToTransmit.
            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            .item(cur_row, 1) = Me.TempToView(m_structSysCurtain.AtticMinTemp)
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(Utilities.increase(cur_decimal), cur_row)
            .item(cur_row, 3) = Utilities.increase(cur_row)

            ' Times are shown through FromNumToTime and parsed back with FromTimeToNum, so the two
            ' conversions must stay inverse.
            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            .item(cur_row, 1) = Utilities.FromNumToTime(m_structSysCurtain.AtticFromTime)
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .item(cur_row, 1) = Utilities.FromNumToTime(m_structSysCurtain.AtticToTime)
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            ' The text comes from GetAtticStopFanDeviceString. The combo is registered as
            ' RelayCode_ with count 30, but PrepareGridForDisplay fills the list through
            ' SetAtticStopFanDeviceCombo and not through that count.
            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan")
            .item(cur_row, 1) = GetAtticStopFanDeviceString()
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"
            .item(cur_row, 3) = cur_row
            Utilities.define_grid_cell_combo(Utilities.increase(cur_row), 30, "RelayCode_", combo_rows)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            .item(cur_row, 1) = Me.TempToView(m_structSysCurtain.MaxTempForAttic)
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(Utilities.increase(cur_decimal), cur_row)
            .item(cur_row, 3) = Utilities.increase(cur_row)

        End With
        ' Called after every row is written, passing the finished table.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Maps the stored byte to relay text. A value of 0 stays at Relays.NONE. A value of 3 becomes
    ''' RADIANT16IGNITION plus 3, so stored values above zero count upward from RADIANT16IGNITION in
    ''' enum order.
    ''' </summary>
    Protected Overridable Function GetAtticStopFanDeviceString() As String

        Dim enum_index As Relays = Relays.NONE

        If (m_structSysCurtain.Attic_Stop_Fan > 0) Then
            enum_index = Relays.RADIANT16IGNITION
        End If

        ' The addition is done on the enum's underlying number and then cast back to Relays.
        enum_index = CType(enum_index + m_structSysCurtain.Attic_Stop_Fan, Relays)

        Return MyBase.GetRelayLanguageString(enum_index)

    End Function
    ''' <summary>
    ''' Uses the same column scheme as the standard layout. It replaces the standard-only curtain
    ''' rows with the Inlet2 rows and a Power_Up_Calib combo, and it adds Attic_To_Level in place of
    ''' the Attic_Stop_Fan relay row.
    ''' </summary>
    Private Sub ConvertDataPrecision(ByRef dg_table As datagridTable)
        Dim i As Integer = 0
        Dim cur_row As Integer = 0
        Dim cur_header As Integer = 0
        Dim cur_decimal As Integer = 0

        With dg_table
            header_rows_list.Insert(Utilities.increase(cur_header), cur_row)
            .item(cur_row, 0) = Language("Sys_Param_Curtains_Header")
            .item(Utilities.increase(cur_row), 1) = ""

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            .item(cur_row, 1) = m_structSysCurtain.Curtain_Step
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            .item(cur_row, 1) = m_structSysCurtain.TR_Curt_Stop_Fan
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
            .item(cur_row, 1) = m_structSysCurtain.Inlet2_Day
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
            .item(cur_row, 1) = m_structSysCurtain.Inlet2_Level
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
            .item(cur_row, 1) = m_structSysCurtain.Inlet2_Calib
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
            .item(cur_row, 1) = Language("PP_Yes_No" & CStr(m_structSysCurtain.Power_Up_Calib))
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
            .item(cur_row, 3) = cur_row
            Utilities.define_grid_cell_combo(Utilities.increase(cur_row), 1, "PP_Yes_No", combo_rows)

            ' The attic heading again falls on row 7, after the header and six curtain rows.
            header_rows_list.Insert(Utilities.increase(cur_header), cur_row)
            .item(cur_row, 0) = Language("Sys_Param_Attic_Header")
            .item(Utilities.increase(cur_row), 1) = ""

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            .item(cur_row, 1) = Me.TempToView(m_structSysCurtain.AtticMinTemp)
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(Utilities.increase(cur_decimal), cur_row)
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            .item(cur_row, 1) = m_structSysCurtain.Attic_To_Level
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            .item(cur_row, 1) = Utilities.FromNumToTime(m_structSysCurtain.AtticFromTime)
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .item(cur_row, 1) = Utilities.FromNumToTime(m_structSysCurtain.AtticToTime)
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .item(cur_row, 3) = Utilities.increase(cur_row)

            .item(cur_row, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            .item(cur_row, 1) = Me.TempToView(m_structSysCurtain.MaxTempForAttic)
            .item(cur_row, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(Utilities.increase(cur_decimal), cur_row)
            .item(cur_row, 3) = Utilities.increase(cur_row)
        End With

        MyBase.UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' AbortTransmit is never set here. Fields that the active layout does not show keep their
    ''' earlier values in the structure.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If (Me.m_enumVentMode = 0) Then 'precision
            UpdateStructPrecision(dg_table, dg_display)
        Else
            UpdateStructStandard(dg_table, dg_display)
        End If
    End Sub
    ''' <summary>
    ''' Reads back exactly the keys that ConvertDataPrecision wrote. A key renamed in one place must
    ''' be renamed in the other, or the lookup will not find the row.
    ''' </summary>
    Private Sub UpdateStructPrecision(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        m_structSysCurtain.Curtain_Step = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step")
        m_structSysCurtain.TR_Curt_Stop_Fan = CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"), Int16)
        m_structSysCurtain.Inlet2_Day = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day")
        m_structSysCurtain.Inlet2_Level = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level")
        m_structSysCurtain.Inlet2_Calib = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib")

        ' Combo values are read from the display grid at the row found by key, not from the table,
        ' and must convert with CByte.
        m_structSysCurtain.Power_Up_Calib = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib"), 1))

        m_structSysCurtain.AtticMinTemp = TempToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp")))
        ' The value passes through CShort before CByte, so it must fit a byte, 0 to 255.
        m_structSysCurtain.Attic_To_Level = CByte(CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level")))

        m_structSysCurtain.AtticFromTime = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time")))
        m_structSysCurtain.AtticToTime = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time")))

        m_structSysCurtain.MaxTempForAttic = TempToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic")))
    End Sub
    ''' <summary>
    ''' Reads back exactly the keys that ConvertDataStandard wrote. Inlet2, Power_Up_Calib and
    ''' Attic_To_Level are left unchanged in this mode.
    ''' </summary>
    Private Sub UpdateStructStandard(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        m_structSysCurtain.Step_Size = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Step_Size")
        m_structSysCurtain.Curtain_Step = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step")
        m_structSysCurtain.Stage_Delay = CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Stage_Delay"), Int16)

        m_structSysCurtain.TR_Curt_Stop_Fan = CType(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"), Int16)
        m_structSysCurtain.Curt_Stop_Fan = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curt_Stop_Fan")

        m_structSysCurtain.CurtRelayLock = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.CurtRelayLock"), 1))

        m_structSysCurtain.AtticMinTemp = Me.TempToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp")))

        ' The byte from the display cell is stored as it is, without the RADIANT16IGNITION offset
        ' that GetAtticStopFanDeviceString adds for display.
        m_structSysCurtain.Attic_Stop_Fan = CByte(dg_display.Item(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"), 1))
        m_structSysCurtain.AtticFromTime = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time")))
        m_structSysCurtain.AtticToTime = Utilities.FromTimeToNum(CStr(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time")))

        m_structSysCurtain.MaxTempForAttic = Me.TempToTransmit(CSng(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic")))
    End Sub
    ''' <summary>
    ''' The list is NONE followed by TUN_FAN1 through EXH_FAN10 in enum order; entries are
    ''' appended, so this order is the order the user sees.
    ''' </summary>
    Protected Overridable Sub SetAtticStopFanDeviceCombo(ByVal AtticStopFanRow As Integer, ByRef dg_display As datagridDisplay)

        ' NONE is added on its own because the loop below starts at TUN_FAN1. Each loop step
        ' relies on the enum values from TUN_FAN1 through EXH_FAN10 being consecutive.
        dg_display.ComboCellList(AtticStopFanRow, 1) = MyBase.GetRelayLanguageString(Relays.NONE)
        For Entry As Relays = Relays.TUN_FAN1 To Relays.EXH_FAN10
            dg_display.ComboCellList(AtticStopFanRow, 1) = MyBase.GetRelayLanguageString(Entry)
        Next

    End Sub

End Class
