''' <summary>
''' Three configuration tables for one controller's install screen: analog input assignments,
''' digital input assignments and analog output settings, each a cTable subclass with its own
''' command ID. Each follows the same cycle. CopyData moves raw fields between conv_buf and private
''' arrays, and SetRowsAndColsNum sizes the grid. PrepareGridForDisplay builds headers and combo
''' lists, ConvertDataFromStructureToDataTable fills cells from the arrays, and UpdateStruct reads
''' the edited grid back. Every step checks Table_Version first and does nothing for versions it has
''' no branch for. Analog inputs are stored for two cards but shown for the one chosen by
''' CardNumber, which also needs the PlugAndPlay object handed in through InitializeTable.
''' </summary>
Public Class AnalogSensors
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Slots per card; grid rows start at slot 1, so slot 0 is stored and exchanged but never shown
    ''' or edited in the grid.
    ''' </summary>
    Private Const ARRAY_SIZE As Short = 12
    ''' <summary>
    ''' Zero-based card index into the first dimension of both arrays; CardNumber exposes it
    ''' one-based.
    ''' </summary>
    Private card_number As Byte
    ''' <summary>
    ''' Sensor function code per card and slot; each code matches an AnalogSensor value and is
    ''' appended to the PPE_Install_Analog_Combo text key.
    ''' </summary>
    Private m_arrayIntAnalogSensors(1, 11) As Byte
    ''' <summary>
    ''' Temperature input type per card and slot, holding TempSensorType values; only exchanged and
    ''' shown when Table_Version is 6.
    ''' </summary>
    Private m_arrayIntTempSensorType(1, 11) As Byte
    ''' <summary>
    ''' Set from the related objects in InitializeTable and consulted before display to see whether
    ''' the chosen card is present.
    ''' </summary>
    Private m_objPandP As PlugAndPlay

    Public Sub New()
        m_intTableCommandID = 63
        _ShowColumnsHeader = True
        enable_send_to = False
    End Sub
    ''' <summary>
    ''' Takes a one-based card number and a zero-based slot, e.g. Sensor(2, 3) reads
    ''' m_arrayIntAnalogSensors(1, 3).
    ''' </summary>
    Default Public ReadOnly Property Sensor(ByVal analog_input As Byte, ByVal index As Integer) As Byte
        Get
            Return m_arrayIntAnalogSensors(analog_input - 1, index)
        End Get
    End Property

    ''' <summary>
    ''' Converts between the one-based number callers use and the zero-based card_number: setting 1
    ''' stores 0, and reading back gives 1. Callers are expected to pass 1 or 2.
    ''' </summary>
    Public Property CardNumber() As Byte
        Get
            Return card_number + 1
        End Get
        Set(value As Byte)
            card_number = value - 1
        End Set
    End Property

    ''' <summary>
    ''' Codes for what an analog input is assigned to. The numeric value is what is stored and what
    ''' builds the combo text key, so NONE is 0, Temp_Sensor_1 to Temp_Sensor_13 are 1 to 13 and
    ''' Curtain_6 is 24.
    ''' </summary>
    Private Enum AnalogSensor
        NONE = 0
        Temp_Sensor_1
        Temp_Sensor_2
        Temp_Sensor_3
        Temp_Sensor_4
        Temp_Sensor_5
        Temp_Sensor_6
        Temp_Sensor_7
        Temp_Sensor_8
        Temp_Sensor_9
        Temp_Sensor_10
        Temp_Sensor_11
        Temp_Sensor_12
        Temp_Sensor_13
        Circuit_Breaker
        Hum_Sensor_In
        Hum_Sensor_Out
        Wind_Direction
        CO2_Sensor
        Curtain_1
        Curtain_2
        Curtain_3
        Curtain_4
        Curtain_5
        Curtain_6
    End Enum

    ''' <summary>
    ''' NTC and FourTo20mA are 0 and 1; None is &amp;HFF and marks a slot that is not a temperature
    ''' input.
    ''' </summary>
    Private Enum TempSensorType
        None = &HFF
        NTC = &H0
        FourTo20mA
    End Enum
    ''' <summary>
    ''' Picks the PlugAndPlay instance out of the related objects by runtime type name. If several
    ''' are passed the last one is kept, and if none is passed m_objPandP stays Nothing.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType().Name
                Case "PlugAndPlay"
                    m_objPandP = _RelatedObjects.Item(i)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Versions below 5 exchange nothing.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version >= 5 Then
            CopyDataVer5(data_direction)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Walks both cards, 12 slots each, card by card. For version 6 each slot's type byte follows
    ''' its sensor byte, so version 5 moves 24 elements and version 6 moves 48. last_position starts
    ''' at 1 and the same variable is passed to every call.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DalnoMex.DataDirection)
        Dim last_position As Integer = 1
        For i = 0 To 1
            For J = 0 To ARRAY_SIZE - 1
                DalnoMex.Utilities.ElementConverter(conv_buf, m_arrayIntAnalogSensors(i, J), data_direction, last_position, IsBigEndian)
                If Table_Version = 6 Then
                    DalnoMex.Utilities.ElementConverter(conv_buf, m_arrayIntTempSensorType(i, J), data_direction, last_position, IsBigEndian)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' For versions below 5 the function ends without a Return and yields False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version >= 5 Then
            Return DisplayDataGridVer5(dg_display)
        End If
    End Function

    ''' <summary>
    ''' Returns False without building the grid when the selected card is not present, so the caller
    ''' can tell the table was not prepared.
    ''' </summary>
    Private Function DisplayDataGridVer5(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i, J As Integer
        Dim sensor_types As Byte
        Dim temp_sensor_type As TempSensorType

        ' card_number + 1 is the one-based card number the PlugAndPlay lookup is indexed with; a
        ' zero result is treated as no card.
        If m_objPandP(card_number + 1) = 0 Then
            MessageBox.Show(Language.Item("PPE_No_Card_Msg"), Me.m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language.Item("PPE_Install_Analog0").ToString
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language.Item("PPE_Install_Analog1").ToString
        If Table_Version = 6 Then
            dg_display.TheDataGrid.Columns.Item(2).HeaderText = Language.Item("PPE_Install_Analog2").ToString
        End If

        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

        ' Column 1 becomes a combo so the sensor function is picked by its text.
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

        If Table_Version = 6 Then
            dg_display.ColumnPresentation(2) = New DataGridViewComboBoxCell

            ' Row i shows slot i + 1. Rows whose stored type is None get no type choices; other
            ' rows get NTC and then 4-20mA.
            For i = 0 To m_intTableTotalRows - 1 Step 1
                temp_sensor_type = CType(Me.m_arrayIntTempSensorType(card_number, i + 1), TempSensorType)

                If Not (temp_sensor_type = TempSensorType.None) Then
                    dg_display.ComboCellList(i, 2) = Language.Item("TempSensorTypeCombo" & TempSensorType.NTC.ToString)
                    dg_display.ComboCellList(i, 2) = Language.Item("TempSensorTypeCombo" & TempSensorType.FourTo20mA.ToString)
                End If
            Next
        End If

        ' Each row's sensor combo lists the texts for codes 0 through Curtain_6, 25 entries in
        ' AnalogSensor order.
        For i = 0 To m_intTableTotalRows - 1 Step 1
            Dim SensorType As AnalogSensor = AnalogSensor.NONE
            Do
                If Table_Version < 5 And SensorType = AnalogSensor.CO2_Sensor Then
                    Continue For
                End If
                dg_display.ComboCellList(i, 1) = CStr(Language.Item("PPE_Install_Analog_Combo" & SensorType)).ToString
                SensorType += 1
            Loop Until SensorType > AnalogSensor.Curtain_6
        Next

        Return True
    End Function
    ''' <summary>
    ''' Eleven rows for slots 1 to 11. Version 6 adds the temperature type column to the number and
    ''' sensor columns.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = ARRAY_SIZE - 1
        m_intTableTotalColumns = 2

        If (Table_Version = 6) Then
            m_intTableTotalColumns += 1
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Me.Table_Version >= 5 Then
            UpdateDataGridVer5(dg_table)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Fills each row with its one-based number, the text of its stored sensor code and, in version
    ''' 6, the text of its type. For example, row 0 reads slot 1, and a type of None builds the key
    ''' TempSensorTypeComboNone.
    ''' </summary>
    Private Sub UpdateDataGridVer5(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        Dim TempSensorType As TempSensorType

        For i = 0 To m_intTableTotalRows - 1 Step 1
            TempSensorType = CType(Me.m_arrayIntTempSensorType(card_number, i + 1), TempSensorType)
            dg_table.AddData((i + 1), i, 0)
            dg_table.AddData(Language.Item("PPE_Install_Analog_Combo" & m_arrayIntAnalogSensors(card_number, i + 1)), i, 1)
            If Table_Version = 6 Then
                dg_table.AddData(Language.Item("TempSensorTypeCombo" & TempSensorType.ToString), i, 2)
            End If
        Next
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version >= 5 Then
            UpdateStructVer5(dg_table, dg_display)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Writes the chosen sensor code for each slot of the current card, then in version 6 settles
    ''' the slot's type from that code. The other card's slots are left as they were.
    ''' </summary>
    Private Sub UpdateStructVer5(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer
        Dim TempSensorType As TempSensorType

        For i = 0 To m_intTableTotalRows - 1 Step 1
            m_arrayIntAnalogSensors(card_number, i + 1) = dg_display(i, 1)
            If Table_Version = 6 Then
                Dim Temp As Byte = dg_display(i, 1)
                ' Code 0 blanks the type cell with --- and stores None. Codes 1 to 13, the
                ' temperature sensors, default to NTC when the cell still shows ---, and otherwise
                ' keep the chosen type. Any other code stores None and leaves the cell as it is.
                Select Case Temp
                    Case Is = 0
                        dg_table.AddData("---", i, 2)
                        TempSensorType = TempSensorType.None
                    Case 1 To 13
                        If dg_table(i, 2).ToString = "---" Then
                            dg_table.AddData(Language.Item("TempSensorTypeCombo" & TempSensorType.NTC.ToString), i, 2)
                            TempSensorType = TempSensorType.NTC
                        Else
                            TempSensorType = dg_display(i, 2)
                        End If
                    Case Else
                        TempSensorType = TempSensorType.None
                End Select
                m_arrayIntTempSensorType(card_number, i + 1) = TempSensorType
            End If
        Next

    End Sub

    ''' <summary>
    ''' This table has no per-cell checks.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
    End Sub
    ''' <summary>
    ''' Returns the current card's 12 stored codes as text, slot 0 included, in the same order as
    ''' the Sensor property's second argument.
    ''' </summary>
    Public Function ToArray() As String()
        Dim intCurPos, i As Integer
        Dim strTemp(ARRAY_SIZE - 1) As String

        intCurPos = 0

        For i = 0 To ARRAY_SIZE - 1 Step 1
            strTemp(i) = m_arrayIntAnalogSensors(card_number, i).ToString
        Next
        Return strTemp
    End Function
End Class
''' <summary>
''' Digital input assignments: nine code slots, of which slots 1 to 8 appear as grid rows; only
''' Table_Version 1 is handled.
''' </summary>
Public Class DigitalSensors
    Inherits SolnoLio.cTable

    Private Const ARRAY_SIZE As Short = 9
    Private digital_sensors(ARRAY_SIZE - 1) As Byte
    Public Sub New()
        m_intTableCommandID = 64
        _ShowColumnsHeader = True
        enable_send_to = False
    End Sub
    Default Public ReadOnly Property Sensor(ByVal index As Integer) As Object
        Get
            ' Accepts 1 to 8; any other index shows a message and returns 0, so slot 0 cannot be
            ' read through this property.
            If ((index >= 1) And index <= ARRAY_SIZE - 1) Then
                Return digital_sensors(index)
            Else
                MessageBox.Show("No sensor " & index)
                Return (0)
            End If
        End Get
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If (Table_Version = 1) Then
            CopyDataVer1(data_direction)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Each slot is converted at an explicit position i + 1, so slot 0 goes to position 1 and slot
    ''' 8 to position 9, with no running position carried between calls.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim dummy_last_obj As Object = 1
        For i = 0 To ARRAY_SIZE - 1
            DalnoMex.Utilities.ElementConverter(conv_buf, digital_sensors(i), data_direction, i + 1)
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If (Table_Version = 1) Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function
    ''' <summary>
    ''' Every row gets the same combo: codes 0 to 14 from their own keys, then two entries from the
    ''' Combo15 key with # replaced by 1 and by 2, which stand for stored codes 15 and 16.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim row_num, indx As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language.Item("PPE_Install_Analog0").ToString
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language.Item("PPE_Install_Analog1").ToString

        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

        For row_num = 0 To m_intTableTotalRows - 1 Step 1
            For indx = 0 To 14
                dg_display.ComboCellList(row_num, 1) = CStr(Language.Item("PPE_Install_Digital_Combo" & indx)).ToString
            Next
            dg_display.ComboCellList(row_num, 1) = CStr(Language.Item("PPE_Install_Digital_Combo15")).ToString.Replace("#", 1)
            dg_display.ComboCellList(row_num, 1) = CStr(Language.Item("PPE_Install_Digital_Combo15")).ToString.Replace("#", 2)
        Next

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            ' Eight rows, one for each of slots 1 to 8.
            m_intTableTotalRows = 8
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If (Table_Version = 1) Then
            UpdateDataGridVer1(dg_table)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Row r shows slot r + 1. Codes below 15 use their own text key, while 15 and 16 both use the
    ''' Combo15 text with # set to 1 or 2; for example, a stored 16 builds the key from 16 - 1 and
    ''' shows it with 2. Codes above 16 leave column 1 unfilled.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim row_num As Integer
        For row_num = 0 To m_intTableTotalRows - 1 Step 1
            dg_table.AddData(row_num + 1, row_num, 0)
            If digital_sensors(row_num + 1) < 15 Then
                dg_table.AddData(Language.Item("PPE_Install_Digital_Combo" & digital_sensors(row_num + 1)), row_num, 1)
            ElseIf digital_sensors(row_num + 1) = 15 Then
                dg_table.AddData(Language.Item("PPE_Install_Digital_Combo" & digital_sensors(row_num + 1)).ToString.Replace("#", 1), row_num, 1)
            ElseIf digital_sensors(row_num + 1) = 16 Then
                dg_table.AddData(Language.Item("PPE_Install_Digital_Combo" & (digital_sensors(row_num + 1) - 1)).ToString.Replace("#", 2), row_num, 1)
            End If
        Next
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If (Table_Version = 1) Then
            UpdateStructVer1(dg_table, dg_display)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Stores each row's column 1 value into slot row + 1; slot 0 keeps its value.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim row_num As Integer
        For row_num = 0 To m_intTableTotalRows - 1 Step 1
            digital_sensors(row_num + 1) = dg_display(row_num, 1)
        Next
    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
    End Sub
    ''' <summary>
    ''' Returns all nine slots as text, slot 0 included.
    ''' </summary>
    Public Function ToArray() As String()
        Dim intCurPos, i As Integer
        Dim strTemp(ARRAY_SIZE - 1) As String

        intCurPos = 0

        For i = 0 To ARRAY_SIZE - 1 Step 1
            strTemp(i) = digital_sensors(i).ToString
        Next
        Return strTemp
    End Function
End Class
''' <summary>
''' One analog output record, kept in the order its fields are exchanged: a function code, a Dummy
''' byte that is exchanged but never shown, and two Single values that the grid edits within 0 to
''' 10. V_Out is Nothing until Initialize sizes it to two elements.
''' </summary>
Friend Structure AnalogOutput_Struct
    Public Func, Dummy As Byte
    Public V_Out() As Single
    Public Sub Initialize()
        ReDim V_Out(1)
    End Sub
End Structure
''' <summary>
''' Analog output settings for eight outputs; only Table_Version 6 is handled, with four grid
''' columns.
''' </summary>
Public Class AnalogOutput
    Inherits SolnoLio.cTable
    Private Const ARRAY_SIZE As Short = 8
    Private analog_output(ARRAY_SIZE - 1) As AnalogOutput_Struct
    Public Sub New()
        m_intTableCommandID = 65
        _ShowColumnsHeader = True
        ' Each record needs its V_Out array before CopyData or the grid can index V_Out(0) and
        ' V_Out(1).
        For i As Integer = 0 To ARRAY_SIZE - 1
            analog_output(i).Initialize()
        Next
        enable_send_to = False
    End Sub
    ''' <summary>
    ''' Returns only the function code of the output at a zero-based index.
    ''' </summary>
    Default Public ReadOnly Property AnalogOut(ByVal index As Integer) As Byte
        Get
            Return analog_output(index).Func
        End Get
    End Property
    Public ReadOnly Property AnalogOutCount() As Byte
        Get
            Return ARRAY_SIZE
        End Get
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If (Table_Version = 6) Then
            CopyDataVer6(data_direction)
            Return
        End If
    End Sub
    ''' <summary>
    ''' For each output, converts Func, Dummy, V_Out(0) and V_Out(1) in that order, passing
    ''' dummy_last_obj as the position argument. If any conversion throws, the remaining fields of
    ''' that output are skipped and the loop moves on to the next output.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim last_position As Integer
        Dim dummy_last_obj As Object
        dummy_last_obj = 1
        last_position = 0

        For i = 0 To ARRAY_SIZE - 1 Step 1
            Try
                DalnoMex.Utilities.ElementConverter(conv_buf, analog_output(i).Func, data_direction, dummy_last_obj, IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, analog_output(i).Dummy, data_direction, dummy_last_obj, IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, analog_output(i).V_Out(0), data_direction, dummy_last_obj, IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, analog_output(i).V_Out(1), data_direction, dummy_last_obj, IsBigEndian)
            Catch ex As Exception
            End Try
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If (Table_Version = 6) Then
            Return DisplayDataGridVer6(dg_display)
        End If
    End Function
    ''' <summary>
    ''' Columns 2 and 3 show their values with one decimal. The function combo lists keys 0 to 26,
    ''' 27 entries, and is the same for every row.
    ''' </summary>
    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim index, combo_index As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language.Item("PPE_Analog_Output0").ToString
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language.Item("PPE_Analog_Output1").ToString
        dg_display.TheDataGrid.Columns.Item(2).HeaderText = Language.Item("PPE_Analog_Output2").ToString
        dg_display.TheDataGrid.Columns.Item(3).HeaderText = Language.Item("PPE_Analog_Output3").ToString
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True

        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnFormat(3) = "{0:0.0}"

        For index = 0 To m_intTableTotalRows - 1 Step 1
            For combo_index = 0 To 26
                dg_display.ComboCellList(index, 1) = CStr(Language.Item("PPE_Install_Analog_Out_Combo" & combo_index)).ToString
            Next
        Next

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 6 Then
            m_intTableTotalColumns = 4
            m_intTableTotalRows = 8
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If (Table_Version = 6) Then
            UpdateDataGridVer6(dg_table)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Rows map directly to outputs 0 to 7. ValueValidation restores rejected cells from
    ''' help_array, so UpdateHelpArray is called only after every cell is written.
    ''' </summary>
    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        Dim row_num As Integer
        For row_num = 0 To m_intTableTotalRows - 1 Step 1
            dg_table.AddData(row_num + 1, row_num, 0)
            dg_table.AddData(Language.Item("PPE_Install_Analog_Out_Combo" & analog_output(row_num).Func), row_num, 1)
            dg_table.AddData(analog_output(row_num).V_Out(0), row_num, 2)
            dg_table.AddData(analog_output(row_num).V_Out(1), row_num, 3)
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If (Table_Version = 6) Then
            UpdateStructVer6(dg_table, dg_display)
            Return
        End If
    End Sub
    ''' <summary>
    ''' Takes the function from the display's column 1 and the two values from the table's columns 2
    ''' and 3, converted to Single.
    ''' </summary>
    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim row_num As Integer
        For row_num = 0 To m_intTableTotalRows - 1 Step 1
            analog_output(row_num).Func = dg_display(row_num, 1)
            analog_output(row_num).V_Out(0) = CType(dg_table(row_num, 2, -1), Single)
            analog_output(row_num).V_Out(1) = CType(dg_table(row_num, 3, -1), Single)
        Next
    End Sub
    ''' <summary>
    ''' Only columns 2 and 3 are checked. A value that fails CheckMinus or is not numeric is
    ''' replaced by the saved help_array value. A numeric value outside 0 to 10, e.g. 12.5, shows
    ''' the min/max message and is reverted. An accepted value, e.g. 7.5, becomes the new saved
    ''' value for that cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value, max_value, cur_value As Object
        min_value = 0
        max_value = 0
        cur_value = 0

        cur_value = dg_table(row_num, col_num, -1)
        Select Case col_num
            Case 2, 3
                If Not DalnoMex.Utilities.CheckMinus(cur_value) Or Not IsNumeric(cur_value) Then
                    dg_table(row_num, col_num, -1) = help_array.GetValue(row_num, col_num)
                    Exit Sub
                Else
                    min_value = 0
                    max_value = 10
                End If
            Case Else
                Exit Sub
        End Select

        If Not DalnoMex.Utilities.CheckMinMaxValue(cur_value, min_value, max_value) Then
            DalnoMex.Utilities.ShowMinMaxMsg(CStr(Language.Item("PPE_Message3")), min_value, max_value)
            dg_table(row_num, col_num, -1) = help_array.GetValue(row_num, col_num)
            Exit Sub
        Else
            help_array.SetValue(cur_value, row_num, col_num)
        End If

    End Sub
    ''' <summary>
    ''' Returns the eight function codes as text in output order.
    ''' </summary>
    Public Function ToArray() As String()
        Dim i As Integer
        Dim strTemp(ARRAY_SIZE - 1) As String

        For i = 0 To ARRAY_SIZE - 1 Step 1
            strTemp(i) = CStr(analog_output(i).Func)
        Next
        Return strTemp
    End Function
End Class
