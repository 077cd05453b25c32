' Moves a controller humidity settings table between a byte buffer and a two-column grid. Table
' versions 1 to 3 use a three-field layout, and every later version uses a six-field layout.
' InitializeTable must run first, because it builds the fan choice lists from the relay layout,
' and display, update and conversion all index into those lists. CopyData fills or serializes the
' structure for the current version through conv_buf. ConvertDataFromStructureToDataTable writes
' labels and values into the grid, ValueValidation checks typed cells against help_array, and
' UpdateStruct reads grid edits back into the structure.
Option Strict Off
Option Explicit On

Imports SolnoLio
Imports DalnoMex
Imports System.Windows.Forms

Public Class Sys_Humidity
    Inherits cPlatinumTable


    ''' <summary>
    ''' Layout for table versions 1 to 3. CopyDataVer1 serializes these fields in its own explicit
    ''' order: compensation relay code, then hysteresis, then the below-heat flag.
    ''' </summary>
    Private Structure Sys_Humidity_struct
        Dim Ventilation_Compensation As Short
        Dim Humidity_Hyst As Byte
        Dim Humidity_Below_heat As Byte
    End Structure

    ''' <summary>
    ''' Layout for version 4 and later. Fan stores the value 0, the value 1 or a relay code, never a
    ''' combo position. CopyDataVer4 sends these six fields and then one padding byte.
    ''' </summary>
    Private Structure Sys_Humidity_struct_New
        Dim Outside_Temp_to_Treat_by_Heaters As Single
        Dim Diff_to_Stop_Treatment_by_Heaters As Single
        Dim Fan As Short
        Dim Humidity_Hyst As Byte
        Dim Humidity_Below_heat As Byte
        Dim Humidity_Treatment_by_Heaters As Byte
    End Structure

    ''' <summary>
    ''' Version 1 to 3 choices. Position 0 holds 0, and the existing fan relays follow in enum
    ''' order, so a combo position is an index into this list.
    ''' </summary>
    Private m_ListEnumFanCombo As New List(Of Relays)
    Private m_structHumidty As Sys_Humidity_struct
    Private m_structHumidty_New As Sys_Humidity_struct_New
    ''' <summary>
    ''' Version 4 and later: maps a stored Fan value (0, 1 or a relay code) to its display text.
    ''' </summary>
    Private m_strComboList As New Generic.Dictionary(Of Short, String)
    ''' <summary>
    ''' Version 4 and later: maps a combo position to a stored Fan value. For example, if only
    ''' TUN_FAN1 and EXH_FAN2 exist, the map is {0:0, 1:1, 2:TUN_FAN1, 3:EXH_FAN2}.
    ''' </summary>
    Private m_intComboList As New Generic.Dictionary(Of Short, Short)

    ''' <summary>
    ''' Display text for row 2 in version 4 and later. It is refreshed when CopyDataVer4 reads input
    ''' and when UpdateStructVer4 runs.
    ''' </summary>
    Private m_strSelectedDevice As String

    Public Sub New()
        m_intTableCommandID = 108
        _ShowColumnsHeader = False
    End Sub

    Default Public ReadOnly Property ListEnumFanCombo(ByVal Index As Short) As String
        Get
            ' Turns a combo position into the localized name of the relay stored at that position.
            ListEnumFanCombo = GetRelayLanguageString(CShort(m_ListEnumFanCombo(Index)))
        End Get
    End Property


    Public ReadOnly Property ComboListItem(ByVal Index As Short) As String
        Get
            ComboListItem = m_strComboList(Index)
        End Get
    End Property

    Public ReadOnly Property ComboIntItem(ByVal Index As Short) As String
        Get
            ' Returns the stored value for a combo position, as text, rather than the position
            ' itself.
            ComboIntItem = CStr(m_intComboList(Index))
        End Get
    End Property

    Public ReadOnly Property TotalComboItems() As Short
        Get
            TotalComboItems = m_strComboList.Count
        End Get
    End Property


    Public ReadOnly Property TotalFan() As Short
        Get
            ' The highest valid index into m_ListEnumFanCombo, which is also the number of fans
            ' without the leading 0 entry.
            TotalFan = m_ListEnumFanCombo.Count - 1
        End Get
    End Property

    Public Property strSelectedDevice() As String
        Get
            strSelectedDevice = m_strSelectedDevice
        End Get
        Set(ByVal Value As String)
            m_strSelectedDevice = Value
        End Set
    End Property


    Public Property VentilationCompensation() As Short
        Get
            VentilationCompensation = m_structHumidty.Ventilation_Compensation
        End Get
        Set(ByVal Value As Short)
            ' A value at or above the list count is taken as a relay code and is stored only if
            ' that relay is in the list. A smaller value is taken as a combo position. For
            ' example, with [0, TUN_FAN1, TUN_FAN2], the value 2 stores the code for TUN_FAN2.
            If Value >= m_ListEnumFanCombo.Count Then
                If m_ListEnumFanCombo.Contains(CType(Value, Relays)) Then
                    m_structHumidty.Ventilation_Compensation = Value
                End If
            Else
                m_structHumidty.Ventilation_Compensation = m_ListEnumFanCombo.Item(Value)
            End If
        End Set
    End Property

    Public Property Fan() As Short
        Get
            Fan = m_structHumidty_New.Fan
        End Get
        Set(ByVal Value As Short)
            ' The setter takes a combo position and stores the mapped value, while the getter
            ' returns that stored value. A position missing from the map throws
            ' KeyNotFoundException.
            m_structHumidty_New.Fan = m_intComboList(Value)
        End Set
    End Property

    Public Property HumidityHyst() As Byte
        Get
            HumidityHyst = m_structHumidty.Humidity_Hyst
        End Get
        Set(ByVal Value As Byte)
            m_structHumidty.Humidity_Hyst = Value
        End Set
    End Property

    Public Property HumidityHyst_New() As Byte
        Get
            HumidityHyst_New = m_structHumidty_New.Humidity_Hyst
        End Get
        Set(ByVal Value As Byte)
            m_structHumidty_New.Humidity_Hyst = Value
        End Set
    End Property

    Public Property HumidityBelowheat() As Byte
        Get
            HumidityBelowheat = m_structHumidty.Humidity_Below_heat
        End Get
        Set(ByVal Value As Byte)
            m_structHumidty.Humidity_Below_heat = Value
        End Set
    End Property


    Public Property HumidityBelowheat_New() As Byte
        Get
            HumidityBelowheat_New = m_structHumidty_New.Humidity_Below_heat
        End Get
        Set(ByVal Value As Byte)
            m_structHumidty_New.Humidity_Below_heat = Value
        End Set
    End Property


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The base call comes first, ahead of the reads of Table_Version and _RelaysLayout below.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Select Case Table_Version
            Case 1 To 3
                ' Clearing first keeps a repeated initialization from duplicating entries.
                m_ListEnumFanCombo.Clear()
                m_ListEnumFanCombo.Add(0)

                For i As Relays = Relays.TUN_FAN1 To Relays.EXH_FAN10
                    If RelayExist(_RelaysLayout, i) Then
                        m_ListEnumFanCombo.Add(i)
                    End If
                Next i


            Case Else
                m_strComboList.Clear()
                m_intComboList.Clear()

                ' Keys 0 and 1 are fixed choices that come before any fan.
                m_strComboList.Add(0, CStr(Language("PP_TreatmentBy0")))
                m_strComboList.Add(1, CStr(Language("PP_Level")))

                For i As Relays = Relays.TUN_FAN1 To Relays.TUN_FAN20
                    If RelayExist(_RelaysLayout, i) Then
                        ' The key is the relay code, and the label is the localized tunnel fan
                        ' text followed by the relay's offset from TUN_FAN1 plus one.
                        m_strComboList.Add(CShort(i), CStr(Language.Item("Relay_layout_" & "TunnelFan") & (i - Relays.TUN_FAN1 + 1)))
                    End If
                Next

                For j As Relays = Relays.EXH_FAN1 To Relays.EXH_FAN10
                    If RelayExist(_RelaysLayout, j) Then
                        m_strComboList.Add(CShort(j), CStr(Language.Item("Relay_layout_" & "ExhFan") & (j - Relays.EXH_FAN1 + 1)))
                    End If
                Next

                ' Positions 0 and 1 are already taken by the fixed choices, so fan positions start
                ' at 2.
                Dim intCount As Byte = 2

                m_intComboList.Add(0, 0)
                m_intComboList.Add(1, 1)

                ' Walks the relays in the same enum order as the string list, so each position
                ' here lines up with the combo items that PrepareGridForDisplay builds.
                For k As Relays = Relays.TUN_FAN1 To Relays.EXH_FAN10
                    If RelayExist(_RelaysLayout, k) Then
                        m_intComboList.Add(intCount, CShort(k))
                        intCount += 1
                    End If
                Next

        End Select
    End Sub

    ''' <summary>
    ''' The version decides which layout is read or written, so Table_Version must already be set.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Select Case Table_Version
            Case 1 To 3
                CopyDataVer1(data_direction)
            Case Else
                CopyDataVer4(data_direction)
        End Select

    End Sub

    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)

        ' The same pos is passed to every call, so each field follows the previous one in
        ' conv_buf, starting at 1.
        Dim pos As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structHumidty.Ventilation_Compensation, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structHumidty.Humidity_Hyst, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structHumidty.Humidity_Below_heat, data_direction, pos)
    End Sub

    Public Sub CopyDataVer4(ByVal data_direction As DataDirection)

        Dim pos As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_structHumidty_New.Outside_Temp_to_Treat_by_Heaters, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structHumidty_New.Diff_to_Stop_Treatment_by_Heaters, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structHumidty_New.Fan, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structHumidty_New.Humidity_Hyst, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structHumidty_New.Humidity_Below_heat, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structHumidty_New.Humidity_Treatment_by_Heaters, data_direction, pos)
        ' Trailing padding byte. It is read and discarded on input, and written with the Byte
        ' default of 0 on output.
        Dim Dummy As Byte
        Utilities.ElementConverterA(conv_buf, Dummy, data_direction, pos)

        If data_direction = DalnoMex.DataDirection.Inp Then

            ' On input, a Fan value that has no key in m_strComboList throws KeyNotFoundException.
            m_strSelectedDevice = m_strComboList(m_structHumidty_New.Fan)
        End If

    End Sub
    ''' <summary>
    ''' Row 1 is a Yes/No combo and row 2 is a fan combo. Items are added in order, so a combo
    ''' position matches the index that UpdateStruct reads back.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer
        Select Case Table_Version
            Case 1 To 3

                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter 'Situation 18300
                dg_display.TheDataGrid.Columns(0).ReadOnly = True

                dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell 'situaiton 18431


                ' Adds No and then Yes, so positions 0 and 1 match the Humidity_Below_heat value
                ' that ConvertDataFromStructureToDataTableVer1 renders through the PP_Yes_No key.
                dg_display.ComboCellList(1, 1) = Language.Item("PP_Yes_No0")
                dg_display.ComboCellList(1, 1) = Language.Item("PP_Yes_No1")


                ' Item i is the name of m_ListEnumFanCombo(i), so UpdateStructVer1 can index the
                ' list with the selected position.
                For i = 0 To m_ListEnumFanCombo.Count - 1
                    dg_display.ComboCellList(2, 1) = GetRelayLanguageString(m_ListEnumFanCombo(i)) 'situation 18409
                Next

            Case Else
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter 'Situation 18300
                dg_display.TheDataGrid.Columns(0).ReadOnly = True

                dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
                dg_display.ComboCellList(1, 1) = Language.Item("PP_Yes_No0")
                dg_display.ComboCellList(1, 1) = Language.Item("PP_Yes_No1")


                dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell 'situaiton 18431
                ' Goes by position through m_intComboList and then to its text, so combo position
                ' i stands for the stored value m_intComboList(i).
                For i = 0 To m_strComboList.Count - 1
                    dg_display.ComboCellList(2, 1) = m_strComboList(m_intComboList(i))
                Next

                dg_display.CellPresentation(3, 1) = New DataGridViewComboBoxCell
                dg_display.ComboCellList(3, 1) = Language.Item("PP_Yes_No0")
                dg_display.ComboCellList(3, 1) = Language.Item("PP_Yes_No1")

                ' Rows 4 and 5 are temperatures and are shown with one decimal place.
                dg_display.CellFormat(4, 1) = "{0:0.0}"
                dg_display.CellFormat(5, 1) = "{0:0.0}"

        End Select

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' One column holds the labels and the other holds the values. Versions 1 to 3 have 3 rows
        ' and later versions have 6.
        m_intTableTotalColumns = 2

        Select Case Table_Version
            Case 1 To 3
                m_intTableTotalRows = 3
            Case Else
                m_intTableTotalRows = 6
        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Select Case Table_Version
            Case 1 To 3
                ConvertDataFromStructureToDataTableVer1(dg_table)
            Case Else
                ConvertDataFromStructureToDataTableVer4(dg_table)
        End Select

    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer1(ByRef dg_table As datagridTable)

        dg_table.Value(0, 0) = Language.Item("Sys_Humidity_struct.Humidity_Hyst")
        dg_table.Value(1, 0) = Language.Item("Sys_Humidity_struct.Humidity_Below_heat")
        dg_table.Value(2, 0) = Language.Item("Sys_Humidity_struct.Ventilation_Compensation")

        dg_table.Value(0, 1) = m_structHumidty.Humidity_Hyst
        ' The 0/1 flag is turned into a localized text key, for example 1 becomes PP_Yes_No1.
        dg_table.Value(1, 1) = Language.Item("PP_Yes_No" & CStr(m_structHumidty.Humidity_Below_heat))
        ' Shows the name of the stored relay code, not its combo position.
        dg_table.Value(2, 1) = GetRelayLanguageString(m_structHumidty.Ventilation_Compensation)

        ' Refreshes help_array, which ValueValidation restores from and writes back to as the last
        ' accepted value.
        UpdateHelpArray(dg_table)

    End Sub


    Public Sub ConvertDataFromStructureToDataTableVer4(ByRef dg_table As datagridTable)

        dg_table.Value(0, 0) = Language.Item("Sys_Humidity_struct.Humidity_Hyst")
        dg_table.Value(1, 0) = Language.Item("Sys_Humidity_struct.Humidity_Below_heat")
        dg_table.Value(2, 0) = Language.Item("Sys_Humidity_Treatment")
        dg_table.Value(3, 0) = Language.Item("Sys_Humidity_Treatment_By_Heaters")
        dg_table.Value(4, 0) = Language.Item("Sys_Humidity_Treatment_Out_Temp")
        dg_table.Value(5, 0) = Language.Item("Sys_Diff_to_Stop_Treat_By_Heaters")

        dg_table.Value(0, 1) = m_structHumidty_New.Humidity_Hyst
        dg_table.Value(1, 1) = Language.Item("PP_Yes_No" & CStr(m_structHumidty_New.Humidity_Below_heat))
        ' Uses the cached text instead of looking up Fan again.
        dg_table.Value(2, 1) = m_strSelectedDevice
        dg_table.Value(3, 1) = Language.Item("PP_Yes_No" & CStr(m_structHumidty_New.Humidity_Treatment_by_Heaters))
        ' Stored temperatures go through DiffToView for display, and UpdateStructVer4 converts
        ' them back with DiffToTransmit.
        dg_table.Value(4, 1) = DiffToView(m_structHumidty_New.Outside_Temp_to_Treat_by_Heaters)
        dg_table.Value(5, 1) = DiffToView(m_structHumidty_New.Diff_to_Stop_Treatment_by_Heaters)


        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


        Select Case Table_Version
            Case 1 To 3
                UpdateStructVer1(dg_table, dg_display)
            Case Else
                UpdateStructVer4(dg_table, dg_display)
        End Select

    End Sub
    Public Sub UpdateStructVer1(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Hysteresis comes from the typed cell text, while the combo rows come from the display's
        ' selected positions.
        m_structHumidty.Humidity_Hyst = CByte(dg_table.Value(0, 1))
        m_structHumidty.Humidity_Below_heat = CByte(dg_display.Item(1, 1))
        ' The selected position indexes m_ListEnumFanCombo, so the relay code is stored rather
        ' than the position.
        m_structHumidty.Ventilation_Compensation = m_ListEnumFanCombo(CByte(dg_display.Item(2, 1)))

    End Sub

    Public Sub UpdateStructVer4(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_structHumidty_New.Humidity_Hyst = CByte(dg_table.Value(0, 1))
        m_structHumidty_New.Humidity_Below_heat = CByte(dg_display.Item(1, 1))
        ' The combo position is mapped to a stored value, and the cached text is updated from it
        ' so that row 2 shows the new choice.
        m_structHumidty_New.Fan = m_intComboList(CByte(dg_display.Item(2, 1)))
        m_strSelectedDevice = m_strComboList(m_structHumidty_New.Fan)

        m_structHumidty_New.Humidity_Treatment_by_Heaters = CByte(dg_display.Item(3, 1))
        ' Converts the grid values back to the stored form with DiffToTransmit, the reverse of the
        ' DiffToView call used for display.
        m_structHumidty_New.Outside_Temp_to_Treat_by_Heaters = DiffToTransmit(CSng(dg_table.Value(4, 1)))
        m_structHumidty_New.Diff_to_Stop_Treatment_by_Heaters = DiffToTransmit(CSng(dg_table.Value(5, 1)))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1 To 3
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else
                ValueValidationVer4(row_num, col_num, dg_table)
        End Select

    End Sub

    Public Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim Min As Object = 0
        Dim Max As Object = 0
        Dim Value As Object = dg_table.Value(row_num, col_num)

        'combo rows are not validated here
        If row_num = 1 Or row_num = 2 Then
            Exit Sub
        End If

        'check is value is empty
        If Value.ToString = "" Then
            ' An empty entry is replaced with the last accepted value, and no message is shown.
            dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'check if value is non-negative number
        If Not CheckMinus(Value) Or Not IsNumeric(Value) Then 'check non-negative
            dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'check if value between min and max
        Select Case row_num
            Case 0
                ' Hysteresis is accepted only between 1 and 10, inclusive.
                Min = 1
                Max = 10

            Case Else

        End Select

        'check is value between the min to max
        If CheckMinMaxValue(Value, Min, Max) = False Then 'check min and max values
            ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), Min, Max)
            dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Recording the accepted value lets a later invalid entry revert to it.
            help_array(row_num, col_num) = Value 'valid entry
        End If

    End Sub

    Public Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim Min As Object = 0
        Dim Max As Object = 0
        Dim Value As Object = dg_table.Value(row_num, col_num)

        'combo rows are not validated here
        If row_num = 1 Or row_num = 2 Or row_num = 3 Then
            Exit Sub
        End If

        'check is value is empty
        If Value.ToString = "" Then
            dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'check if value is non-negative number
        If Not CheckMinus(Value) Or Not IsNumeric(Value) Then 'check non-negative
            dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        'check if value between min and max
        Select Case row_num
            Case 0
                Min = 1
                Max = 10
            Case 4
                ' Limits are converted with DiffToView so they are compared in the same units the
                ' grid shows: -40 to 0 here, and -10 to 10 for row 5.
                Min = DiffToView(CSng(-40))
                Max = 0
                ' The value is formatted to one decimal before the range check, and this formatted
                ' value is what gets stored in help_array.
                Value = String.Format("{0:0.0}", Value)
            Case 5
                Min = DiffToView(CSng(-10))
                Max = DiffToView(CSng(10))
                Value = String.Format("{0:0.0}", Value)
            Case Else

        End Select

        'check is value between the min to max
        If CheckMinMaxValue(Value, Min, Max) = False Then 'check min and max values
            ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), Min, Max)
            dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' The formatted value becomes the fallback for this cell.
            help_array(row_num, col_num) = Value 'valid entry
        End If

    End Sub

End Class
