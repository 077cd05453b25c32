' Maps a controller table with command 134 between the byte buffer conv_buf and a two-column grid,
' where column 0 holds read-only labels and column 1 holds values. Sys_CO2 uses a two-row layout
' chosen by Table_Version, with versions 1 to 3 in one form and later versions in another;
' Sys_CO2New uses one five-row layout. InitializeTable builds the fan choices from the relays in
' _RelaysLayout. On receive, CopyData fills the fields and refreshes the selected-device text;
' ConvertDataFromStructureToDataTable writes the grid, and UpdateStruct reads the user's picks
' back before a send. Combo picks come back as positions, which m_intComboList or
' m_ListEnumFanCombo turn into relay codes, and m_strComboList turns codes into text, so
' InitializeTable must run before any receive or update.
Imports System.Windows.Forms
Imports Ralsator
Imports DalnoMex
Imports SolnoLio
Imports Controller_408_Tables

''' <summary>
''' Two rows: a yes/no CO2 treatment byte plus a fan, which versions 1 to 3 keep as a relay in
''' Ventilation_Compensation and later versions keep as a code in m_Fan.
''' </summary>
Public Class Sys_CO2
    Inherits cPlatinumTable

    ''' <summary>
    ''' Used only by versions 1 to 3; it holds the relay value itself, not its combo position.
    ''' </summary>
    Private Ventilation_Compensation As Short
    Public m_intCO2Treatment As Byte
    ''' <summary>
    ''' Versions 1 to 3: maps combo position to relay. Position 0 is relay value 0, and later
    ''' positions are each layout relay from TUN_FAN1 up to code 94 in ascending order.
    ''' </summary>
    Private m_ListEnumFanCombo As New List(Of Relays)
    ''' <summary>
    ''' Version 4 and up: maps a code to its display text. Keys 0 and 1 are the non-fan choices, and
    ''' other keys are relay codes.
    ''' </summary>
    Private m_strComboList As New Dictionary(Of Int16, String)
    ''' <summary>
    ''' Version 4 and up: maps combo position to stored code. With only TUN_FAN1 and EXH_FAN1 in the
    ''' layout it holds 0→0, 1→1, 2→TUN_FAN1, 3→EXH_FAN1.
    ''' </summary>
    Private m_intComboList As New Dictionary(Of Int16, Int16)

    Sub New()
        MyBase.New()
        m_intTableCommandID = 134
        _ShowColumnsHeader = False
    End Sub

    Public Property VentilationCompensation As Short
        Get
            Return Ventilation_Compensation
        End Get
        Set(value As Short)
            ' The setter takes a combo position, but the getter returns the relay at that
            ' position, so a value read back cannot be fed to the setter. A position past the list
            ' end throws ArgumentOutOfRangeException.
            Ventilation_Compensation = m_ListEnumFanCombo(value)
        End Set
    End Property

    Public Property CO2Treatment As Byte
        Get
            Return m_intCO2Treatment
        End Get
        Set(value As Byte)
            m_intCO2Treatment = value
        End Set
    End Property

    Private m_strSelectedDevice As String

    Public Property Fan As Short
        Get
            Return m_Fan
        End Get
        Set(value As Short)
            ' The setter takes a combo position and stores the mapped code. A position that is not
            ' a key throws KeyNotFoundException.
            m_Fan = m_intComboList(value)
        End Set
    End Property
    Private m_Fan As Short

    Public Property strSelectedDevice As String
        Get
            Return m_strSelectedDevice
        End Get
        Set(value As String)
            m_strSelectedDevice = value
        End Set
    End Property


    Default Public ReadOnly Property ComboListItem(Index As Short) As String
        Get
            ' Keyed by code, not by combo position.
            Return m_strComboList(Index)
        End Get
    End Property
    Public ReadOnly Property ComboIntItem(Index As Short) As String
        Get
            ' Keyed by combo position; the Int16 code is returned converted to a string.
            Return m_intComboList(Index)
        End Get
    End Property
    Public ReadOnly Property TotalComboItems As Short
        Get
            ' Stays 0 for versions 1 to 3, because their branch never fills this dictionary.
            Return m_strComboList.Count
        End Get
    End Property
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Select Case Table_Version
            Case 1 To 3
                ' Clearing first stops a repeated initialization from duplicating entries.
                m_ListEnumFanCombo.Clear()
                m_ListEnumFanCombo.Add(0)
                For i = Relays.TUN_FAN1 To CType(94, Relays)
                    If Utilities.RelayExist(_RelaysLayout, i) Then m_ListEnumFanCombo.Add(i)
                Next
                For Each rel As Relays In _RelaysLayout
                    ' Logs every layout relay with its name and numeric code; the combo is not
                    ' affected.
                    Utilities.WriteLoggerFile("", "", 0, 0, "Relay: " & rel.ToString & " Code: " & Val(rel), 0, True, False, "", False, False)
                Next

            Case Else
                ' Both dictionaries are cleared because Dictionary.Add throws ArgumentException on
                ' a duplicate key, which a second call would hit.
                m_strComboList.Clear()
                m_intComboList.Clear()
                m_strComboList.Add(0, Language.Item("PP_TreatmentBy0"))
                ' Code 1 shows PP_Level in the list. Once selected, CopyDataVer4 and
                ' UpdateStructVer4 show PP_TreatmentBy1 for it instead.
                m_strComboList.Add(1, Language.Item("PP_Level"))

                'fill with presentation strings
                For i = Relays.TUN_FAN1 To CType(84, Relays)
                    If Utilities.RelayExist(_RelaysLayout, i) Then
                        ' The label gets a 1-based fan number; for example, TUN_FAN1 + 2 gives the
                        ' tunnel fan text followed by 3.
                        m_strComboList.Add(i, Language.Item("Relay_layout_TunnelFan") & (i - Relays.TUN_FAN1 + 1))
                    End If
                Next
                For i = Relays.EXH_FAN1 To CType(94, Relays)
                    If Utilities.RelayExist(_RelaysLayout, i) Then
                        m_strComboList.Add(i, Language.Item("Relay_layout_ExhFan") & (i - Relays.EXH_FAN1 + 1))
                    End If
                Next
                'fill with real values
                Dim intIndex As Byte = 2
                ' Positions 0 and 1 keep codes 0 and 1. Each relay found then takes the next
                ' position from 2 upward, in code order, and that order is the combo order.
                m_intComboList.Add(0, 0)
                m_intComboList.Add(1, 1)
                For i = Relays.TUN_FAN1 To CType(94, Relays)
                    If Utilities.RelayExist(_RelaysLayout, i) Then
                        m_intComboList.Add(intIndex, i)
                        intIndex += 1
                    End If
                Next
        End Select

    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Versions 1 to 3 share one buffer layout, and later versions use another.
        Select Case Table_Version
            Case 1 To 3
                CopyDataVer1(data_direction)
            Case Else
                CopyDataVer4(data_direction)

        End Select
    End Sub

    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The calls share temp_index from buffer position 1, so their order is the buffer layout:
        ' a Short, then a Byte.
        Dim temp_index As Integer = 1

        Utilities.ElementConverterA(conv_buf, Ventilation_Compensation, data_direction, temp_index)
        Utilities.ElementConverterA(conv_buf, m_intCO2Treatment, data_direction, temp_index)
    End Sub

    Public Sub CopyDataVer4(ByVal data_direction As DataDirection)
        Dim temp_index As Integer = 1
        ' Layout for version 4 and up: the fan code as a Short, the yes/no byte, then one more
        ' byte.
        Utilities.ElementConverterA(conv_buf, m_Fan, data_direction, temp_index)
        Utilities.ElementConverterA(conv_buf, m_intCO2Treatment, data_direction, temp_index)
        Dim FanCombo As Byte
        ' FanCombo is a new local, so on send this slot always carries 0.
        Utilities.ElementConverterA(conv_buf, FanCombo, data_direction, temp_index)
        If data_direction = DataDirection.Receive Then
            ' Codes 0 and 1 take text from PP_TreatmentBy0/1. Any other code must be a key added
            ' by InitializeTable, or the dictionary throws KeyNotFoundException.
            Select Case m_Fan
                Case 0 To 1
                    m_strSelectedDevice = Language.Item("PP_TreatmentBy" & m_Fan)
                Case Else
                    m_strSelectedDevice = m_strComboList(m_Fan)
            End Select

        End If

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Select Case Table_Version
            Case 1 To 3
                ' Values sit in column 1; the label column is made read-only.
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).ReadOnly = True
                dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
                dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell

                'first row Yes/No
                dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No0")
                ' The Yes/No texts are given in order 0 then 1, so the index read back in
                ' UpdateStructVer1 equals the stored byte.
                dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No1")
                'second row Relay
                For i = 0 To m_ListEnumFanCombo.Count - 1
                    ' Relay names follow m_ListEnumFanCombo order, so the chosen index is the list
                    ' position that UpdateStructVer1 looks up.
                    dg_display.ComboCellList(1, 1) = GetRelayLanguageString(m_ListEnumFanCombo(i))
                Next

            Case Else
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).ReadOnly = True
                dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
                dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No0")
                dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No1")
                dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
                For i = 0 To m_strComboList.Count - 1
                    ' Texts are given by walking positions from 0 through m_intComboList, so each
                    ' index is the one UpdateStructVer4 maps back to a code. The loop bound comes
                    ' from m_strComboList, so both dictionaries need the same count.
                    dg_display.ComboCellList(1, 1) = m_strComboList(m_intComboList(i))
                Next

        End Select

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Two rows (treatment and fan) by two columns (label and value).
        m_intTableTotalRows = 2
        m_intTableTotalColumns = 2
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
        dg_table(0, 0) = Language.Item("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
        dg_table(1, 0) = Language.Item("Sys_CO2Level_Struct.Ventilation_Compensation")

        ' The stored byte is appended to the key, so 0 selects PP_Yes_No0 and 1 selects
        ' PP_Yes_No1.
        dg_table(0, 1) = Language.Item("PP_Yes_No" & m_intCO2Treatment)
        dg_table(1, 1) = GetRelayLanguageString(Ventilation_Compensation)
        UpdateHelpArray(dg_table)

    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer4(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language.Item("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
        dg_table(1, 0) = Language.Item("Sys_CO2_Treatment")
        dg_table(0, 1) = Language.Item("PP_Yes_No" & m_intCO2Treatment)
        ' Shows the cached text rather than deriving it from m_Fan. It stays empty until
        ' CopyDataVer4 receives data or UpdateStructVer4 runs.
        dg_table(1, 1) = m_strSelectedDevice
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
        ' The combo's selected index becomes the stored byte.
        m_intCO2Treatment = dg_display(0, 1)
        ' The chosen position is converted with CByte and looked up, so the relay itself is
        ' stored, not the position.
        Ventilation_Compensation = m_ListEnumFanCombo(CByte(dg_display(1, 1)))

    End Sub

    Public Sub UpdateStructVer4(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_intCO2Treatment = dg_display(0, 1)
        ' Converts position to code; with the example layout, index 3 stores the EXH_FAN1 code.
        m_Fan = m_intComboList(CByte(dg_display(1, 1)))
        ' The text is refreshed the same way as on receive, so the grid shows the new choice.
        Select Case m_Fan
            Case 0 To 1
                m_strSelectedDevice = Language.Item("PP_TreatmentBy" & m_Fan)
            Case Else
                m_strSelectedDevice = m_strComboList(m_Fan)
        End Select
    End Sub

End Class


''' <summary>
''' Five rows with one fixed layout. The fan choice works like version 4 and up of Sys_CO2.
''' </summary>
Public Class Sys_CO2New
    Inherits cPlatinumTable

    Private m_ListEnumFanCombo As New List(Of Relays)
    Private m_strComboList As New Dictionary(Of Int16, String)
    Private m_intComboList As New Dictionary(Of Int16, Int16)


#Region "New Struct"
    Dim m_structCO2 As Sys_CO2_struct_New
    Private m_strSelectedDevice As String

    ''' <summary>
    ''' CopyDataVer5 converts these fields in this same order.
    ''' </summary>
    Private Structure Sys_CO2_struct_New
        Dim Outside_Temp_to_Treat_by_Heaters As Single
        Dim Diff_to_Stop_Treatment_by_Heaters As Single
        ''' <summary>
        ''' Holds a code from m_intComboList, not a combo position.
        ''' </summary>
        Dim Fan As Short
        Dim Humidity_Below_heat As Byte
        Dim Humidity_Treatment_by_Heaters As Byte

    End Structure
#End Region


    Sub New()
        MyBase.New()
        m_intTableCommandID = 134
        _ShowColumnsHeader = False
    End Sub

    Default Public ReadOnly Property ListEnumFanCombo(Index As Short) As String
        Get
            Return GetRelayLanguageString(m_ListEnumFanCombo(Index))
        End Get
    End Property

    Public ReadOnly Property ComboListItem(Index As Short) As String
        Get
            Return m_strComboList(Index)
        End Get
    End Property
    Public ReadOnly Property ComboIntItem(Index As Short) As String
        Get
            Return m_intComboList(Index)
        End Get
    End Property
    Public ReadOnly Property TotalComboItems As Short
        Get
            Return m_strComboList.Count
        End Get
    End Property
    Public ReadOnly Property TotalFan As Short
        Get
            Return m_ListEnumFanCombo.Count - 1
        End Get
    End Property
    Public Property strSelectedDevice As String
        Get
            Return m_strSelectedDevice
        End Get
        Set(value As String)
            m_strSelectedDevice = value
        End Set
    End Property

    Public Property Fan As Short
        Get
            Return m_structCO2.Fan
        End Get
        Set(value As Short)
            ' Maps a combo position to a code, as in Sys_CO2.Fan; an unknown position throws
            ' KeyNotFoundException.
            m_structCO2.Fan = m_intComboList(value)
        End Set
    End Property
    Public Property HumidityBelowheat_New As Byte
        Get
            Return m_structCO2.Humidity_Below_heat
        End Get
        Set(value As Byte)
            m_structCO2.Humidity_Below_heat = value
        End Set
    End Property
    Public Property HumidityTreatmentbyHeaters_New As Byte
        Get
            Return m_structCO2.Humidity_Treatment_by_Heaters
        End Get
        Set(value As Byte)
            m_structCO2.Humidity_Treatment_by_Heaters = value
        End Set
    End Property
    Public Property OutsideTemptoTreatbyHeaters_New As Single
        Get
            Return m_structCO2.Outside_Temp_to_Treat_by_Heaters
        End Get
        Set(value As Single)
            m_structCO2.Outside_Temp_to_Treat_by_Heaters = value
        End Set
    End Property
    Public Property DifftoStopTreatmentbyHeaters_New As Single
        Get
            Return m_structCO2.Diff_to_Stop_Treatment_by_Heaters
        End Get
        Set(value As Single)
            m_structCO2.Diff_to_Stop_Treatment_by_Heaters = value
        End Set
    End Property
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Builds the combo the same way as version 4 and up of Sys_CO2, clearing first because Add
        ' rejects duplicate keys.
        m_strComboList.Clear()
        m_intComboList.Clear()
        m_strComboList.Add(0, Language.Item("PP_TreatmentBy0"))
        m_strComboList.Add(1, Language.Item("PP_Level"))

        'fill with presentation strings
        For i = Relays.TUN_FAN1 To CType(84, Relays)
            If Utilities.RelayExist(_RelaysLayout, i) Then
                m_strComboList.Add(i, Language.Item("Relay_layout_TunnelFan") & (i - Relays.TUN_FAN1 + 1))
            End If
        Next
        For i = Relays.EXH_FAN1 To CType(94, Relays)
            If Utilities.RelayExist(_RelaysLayout, i) Then
                m_strComboList.Add(i, Language.Item("Relay_layout_ExhFan") & (i - Relays.EXH_FAN1 + 1))
            End If
        Next
        'fill with real values
        Dim intIndex As Byte = 2
        ' Positions 0 and 1 keep codes 0 and 1. Each present relay then takes the next position
        ' from 2 upward.
        m_intComboList.Add(0, 0)
        m_intComboList.Add(1, 1)
        For i = Relays.TUN_FAN1 To CType(94, Relays)
            If Utilities.RelayExist(_RelaysLayout, i) Then
                m_intComboList.Add(intIndex, i)
                intIndex += 1
            End If
        Next

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        CopyDataVer5(data_direction)
    End Sub

    Public Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Dim temp_index As Integer = 1

        ' The buffer layout from position 1 is two Singles, the fan Short, then two Bytes.
        Utilities.ElementConverterA(conv_buf, m_structCO2.Outside_Temp_to_Treat_by_Heaters, data_direction, temp_index)
        Utilities.ElementConverterA(conv_buf, m_structCO2.Diff_to_Stop_Treatment_by_Heaters, data_direction, temp_index)
        Utilities.ElementConverterA(conv_buf, m_structCO2.Fan, data_direction, temp_index)
        Utilities.ElementConverterA(conv_buf, m_structCO2.Humidity_Below_heat, data_direction, temp_index)
        Utilities.ElementConverterA(conv_buf, m_structCO2.Humidity_Treatment_by_Heaters, data_direction, temp_index)

        If data_direction = DataDirection.Receive Then
            ' A code above 1 must already be a key of m_strComboList, so InitializeTable has to
            ' precede a receive.
            Select Case m_structCO2.Fan
                Case 0 To 1
                    m_strSelectedDevice = Language.Item("PP_TreatmentBy" & m_structCO2.Fan)
                Case Else
                    m_strSelectedDevice = m_strComboList(m_structCO2.Fan)
            End Select

        End If
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim intCount As Integer

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Rows 0 and 2 are Yes/No combos and row 1 is the fan combo; rows 3 and 4 are numeric
        ' cells shown with one decimal.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell

        'first row Yes/No
        dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No0")
        dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No1")

        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        For intCount = 0 To m_strComboList.Count - 1
            ' Fan texts are given in position order, so the selected index maps back through
            ' m_intComboList in UpdateStructVer5.
            dg_display.ComboCellList(1, 1) = m_strComboList(m_intComboList(intCount))
        Next
        dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
        'third row Yes/No
        dg_display.ComboCellList(2, 1) = Language.Item("PP_Yes_No0")
        dg_display.ComboCellList(2, 1) = Language.Item("PP_Yes_No1")
        dg_display.CellFormat(3, 1) = "{0:0.0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' The rows are humidity below heat, fan choice, treatment by heaters, outside temperature
        ' and stop difference.
        m_intTableTotalRows = 5
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ConvertDataFromStructureToDataTableVer5(dg_table)
    End Sub

    Public Sub ConvertDataFromStructureToDataTableVer5(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language.Item("Sys_Humidity_struct.Humidity_Below_heat")
        dg_table(1, 0) = Language.Item("Sys_Humidity_Treatment")
        dg_table(2, 0) = Language.Item("Sys_Humidity_Treatment_By_Heaters")
        dg_table(3, 0) = Language.Item("Sys_Humidity_Treatment_Out_Temp")
        dg_table(4, 0) = Language.Item("Sys_Diff_to_Stop_Treat_By_Heaters")

        dg_table(0, 1) = Language.Item("PP_Yes_No" & m_structCO2.Humidity_Below_heat)
        ' m_strSelectedDevice is set by CopyDataVer5 on receive and by UpdateStructVer5, so
        ' this row has no text until data has been received or a fan has been chosen.
        dg_table(1, 1) = m_strSelectedDevice
        dg_table(2, 1) = Language.Item("PP_Yes_No" & m_structCO2.Humidity_Treatment_by_Heaters)
        ' DiffToView is applied on the way into the grid and DiffToTransmit on the way back in
        ' UpdateStructVer5, so the two must stay matched.
        dg_table(3, 1) = DiffToView(m_structCO2.Outside_Temp_to_Treat_by_Heaters)
        dg_table(4, 1) = DiffToView(m_structCO2.Diff_to_Stop_Treatment_by_Heaters)
        ' help_array then holds these shown values, and ValueValidationVer5 writes them back when
        ' an entry is rejected.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer5(dg_table, dg_display)
    End Sub

    Public Sub UpdateStructVer5(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Combo rows return their selected index, which is stored as the byte.
        m_structCO2.Humidity_Below_heat = dg_display(0, 1)
        m_structCO2.Fan = m_intComboList(CByte(dg_display(1, 1)))
        Select Case m_structCO2.Fan
            Case 0 To 1
                m_strSelectedDevice = Language.Item("PP_TreatmentBy" & m_structCO2.Fan)
            Case Else
                m_strSelectedDevice = m_strComboList(m_structCO2.Fan)
        End Select
        m_structCO2.Humidity_Treatment_by_Heaters = dg_display(2, 1)
        ' Rows 3 and 4 are read as text. CSng throws InvalidCastException on non-numeric text,
        ' which ValueValidationVer5 prevents by reverting such cells.
        m_structCO2.Outside_Temp_to_Treat_by_Heaters = DiffToTransmit(CSng(dg_table(3, 1)))
        m_structCO2.Diff_to_Stop_Treatment_by_Heaters = DiffToTransmit(CSng(dg_table(4, 1)))
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationVer5(row_num, col_num, dg_table)
    End Sub

    Public Sub ValueValidationVer5(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim intMin As Object = 0
        Dim intMax As Object = 0
        Dim Value As Object = dg_table(row_num, col_num)

        Select Case row_num
            ' The combo rows need no range check.
            Case 0, 1, 2
                Exit Sub
        End Select

        ' An emptied cell goes back to its last accepted value.
        If Value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Or evaluates both checks. A value that fails CheckMinus or is not numeric is reverted
        ' without a message.
        If Not Utilities.CheckMinus(Value) Or Not (IsNumeric(Value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            ' The lower bound goes through DiffToView, while the upper bound is a literal 0.
            Case 3
                intMin = DiffToView(-40.0F)
                intMax = 0
                Value = String.Format("{0:0.0}", Value)
            Case 4
                ' Both bounds go through DiffToView, starting from -10 and 10.
                intMin = DiffToView(-10.0F)
                intMax = DiffToView(10.0F)
                Value = String.Format("{0:0.0}", Value)

        End Select

        ' If out of range, PP_Message5 is shown with both bounds and the cell reverts.
        If Not Utilities.CheckMinMaxValue(Value, intMin, intMax) Then ' check range of the value
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), intMin, intMax)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' An accepted value replaces the fallback, so a later invalid entry reverts to it.
            help_array(row_num, col_num) = Value
            Exit Sub
        End If


        Exit Sub

    End Sub


End Class
