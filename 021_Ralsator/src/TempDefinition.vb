' Assigns temperature sensors to each controlled device. Every record pairs a device code with a
' bit mask, and the grid shows one row per device with one checkbox column per sensor. Versions 6
' and 70 keep device and mask in the two-element Temp_Definition array, version 7 keeps them in
' the device and sensors fields, and each method dispatches on the version. InitializeTable must
' run first, since it sets the record size and the sensor count that sizes the columns and the
' mask. ConvertDataFromStructureToDataTable expands masks into checkboxes, and UpdateStruct packs
' them back.
Imports SolnoLio
Imports DalnoMex

Public Class TempDefinition
    Inherits SolnoLio.cPlatinumTable
    ''' <summary>
    ''' Both versions keep 144 records, and record 0 is copied but never shown.
    ''' </summary>
    Private Const ARRAY_SIZE As Short = 144
    'ver 6 and 70
    Private temp_definition(ARRAY_SIZE - 1) As TempDefinition_Struct
    'ver 7
    Private temp_definition_ver7(ARRAY_SIZE - 1) As TempDefinition_Struct_ver7
    ''' <summary>
    ''' Raised to 18 in InitializeTable when two analog input cards are fitted (16 in versions 6
    ''' and 70, whose mask is 16 bits). It sets the number of checkbox columns and mask bits.
    ''' </summary>
    Private NOF_SENSORS As Integer = 9

    Sub New()
        MyBase.New
        m_intTableCommandID = 53
        _ShowColumnsHeader = True

        m_strTableName = "TableName_TempDef"

        enable_send_to = True
    End Sub
    ''' <summary>
    ''' Values 1 to 11 name the device groups that get_sensor_group picks by relay range, and the
    ''' higher values are reached only through its fallback cast. The chosen name is appended to
    ''' "Temp_Def_" to form the language key of a row label.
    ''' </summary>
    Private Enum Temp_Sensors_Groups
        None = 0
        Heaters = 1
        Rad_Heaters = 2
        Tunnels = 3
        Exh_Fan = 4
        Stir_Fan = 5
        Cool = 6
        Cool_Pad = 7
        Foggers = 8
        Curtains = 9
        Ext_Sys = 10
        Tunnel_Curtain = 11
        ATTIC = 246
        OUTSIDE = 247
        Third_BROOD = 248
        Second_BROOD = 249
        First_BROOD = 250
        FULL_HOUSE = 251
        NATURAL = 252
        TUNNEL_SETTING = 253
    End Enum

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The version 7 record length is the default, and versions 6 and 70 replace it after
        ' calling each record's Initialize.
        m_intRecordSize = Len(temp_definition_ver7(0))
        If Table_Version = 6 Or Table_Version = 70 Then
            For i = 0 To ARRAY_SIZE - 1
                temp_definition(i).Initialize()
            Next
            m_intRecordSize = Len(temp_definition(0))
        End If

        If _NofAnalogInputCards = 2 Then
            NOF_SENSORS += 9
        End If
        ' The cap keeps the shift of 1S in UpdateStructVer6 at 15 or less.
        If (Table_Version = 6 Or Table_Version = 70) And NOF_SENSORS > 16 Then NOF_SENSORS = 16

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 6 Or Table_Version = 70 Then
            CopyDataVer6(data_direction)
        ElseIf Table_Version = 7 Then
            CopyDataVer7(data_direction)
        End If


    End Sub
    Private Sub CopyDataVer6(ByVal data_direction As DataDirection)

        Dim intCurrentPosition As Integer
        Dim idx As Integer = 0
        Dim intTotalSize As Integer = m_intTotalTableDataSize
        Dim intStructSize As Integer = Len(temp_definition(0))

        ' Record idx starts at position 1 + idx × record length, with its device at that position
        ' and its mask two bytes later, and the loop runs once per record that fits the total data
        ' size.
        For intCurrentPosition = 1 To intTotalSize Step intStructSize

            ElementConverter(conv_buf, temp_definition(idx).Temp_Definition(0), data_direction, intCurrentPosition)
            ElementConverter(conv_buf, temp_definition(idx).Temp_Definition(1), data_direction, intCurrentPosition + 2)

            idx += 1

        Next
    End Sub
    Private Sub CopyDataVer7(ByVal data_direction As DataDirection)
        Dim dataIndex As Integer = 1
        Dim intCurrentPosition As Integer
        Dim idx As Integer = 0
        Dim intTotalSize As Integer = m_intTotalTableDataSize

        Dim intStructSize As Integer = Len(temp_definition_ver7(0))

        ' Here the loop counter only counts records, while the buffer position is dataIndex, which
        ' both calls share, so device and sensors follow each other record after record.
        For intCurrentPosition = 1 To intTotalSize Step intStructSize
            ElementConverterA(conv_buf, temp_definition_ver7(idx).device, data_direction, dataIndex)
            ElementConverterA(conv_buf, temp_definition_ver7(idx).sensors, data_direction, dataIndex)
            idx += 1

        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DataGridDisplay) As Boolean

        ' All three versions share one grid layout, and other versions return False.
        If Table_Version = 6 Or Table_Version = 70 Or Table_Version = 7 Then
            Return DisplayDataGridVer6(dg_display)
        Else
        End If
    End Function
    Private Function DisplayDataGridVer6(ByRef dg_display As DataGridDisplay) As Boolean

        Dim i As Integer

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_R_Layout1"))
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).Frozen = True

        ' Column i holds sensor i, so a checkbox column's index is its sensor number and its mask
        ' bit is i − 1.
        For i = 1 To m_intTableTotalColumns - 1
            dg_display.ColumnPresentation(i) = New DataGridViewCheckBoxCell
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(i).HeaderText = CStr(Language("PP_Temp_Deff") & " " & i)
        Next


        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' There is one name column plus one checkbox column per sensor, and any other version gets
        ' no rows.
        m_intTableTotalColumns = NOF_SENSORS + 1
        m_intTableTotalRows = 0
        If Table_Version = 6 Or Table_Version = 70 Then
            ' Record 0 is never shown. Grid row i maps to record i + 1, and the count, like the
            ' grid fill, stops at the first empty device.
            For i As Integer = 1 To ARRAY_SIZE - 1
                If temp_definition(i).Temp_Definition(0) > 0 Then
                    m_intTableTotalRows += 1
                Else
                    Exit For
                End If
            Next
        ElseIf Table_Version = 7 Then
            ' This follows the same rule as versions 6 and 70, reading the device field.
            For i As Integer = 1 To ARRAY_SIZE - 1
                If temp_definition_ver7(i).device > 0 Then
                    m_intTableTotalRows += 1
                Else
                    Exit For
                End If
            Next
        End If

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DataGridTable)
        If Table_Version = 6 Or Table_Version = 70 Then
            UpdateDataGridVer6(dg_table)
        ElseIf Table_Version = 7 Then
            UpdateDataGridVer7(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer6(ByRef dg_table As DataGridTable)

        Dim i As Integer
        Dim j As Integer
        Dim m As Short

        Dim selectNum = 1
        Dim temp_u16 As Integer
        Dim selected_sensors_group As String = ""

        For i = 0 To m_intTableTotalRows - 1
            If temp_definition(i + 1).Temp_Definition(0) > 0 Then

                ' selectNum restarts at 1 for each row, so bit reading starts again at column 1.
                ' UpdateStructVer6 packs column j into bit j − 1, and this reading must pair them
                ' the same way.
                selectNum = 1
                For j = 1 To NOF_SENSORS
                    temp_u16 = temp_definition(i + 1).Temp_Definition(1) And selectNum

                    m = CShort(temp_u16 / mul2(selectNum))
                    dg_table.AddData(m, i, j)

                Next
                ' The label is the translated group name followed by the number taken from the
                ' device's Relays name, both from get_sensor_group.
                dg_table(i, 0, -1) = Language("Temp_Def_" & get_sensor_group(CType(temp_definition(i + 1).Temp_Definition(0), Relays), selected_sensors_group)) & " " & selected_sensors_group
            Else
                Exit For
            End If
        Next

    End Sub
    Private Sub UpdateDataGridVer7(ByRef dg_table As DataGridTable)
        Dim i As Integer
        Dim j As Integer
        Dim m As Short
        Dim selectNum = 1
        Dim temp_u16 As Integer
        Dim selected_sensors_group As String = ""

        For i = 0 To m_intTableTotalRows - 1
            If temp_definition_ver7(i + 1).device > 0 Then

                ' This uses the same bit-to-column reading as version 6, applied to the sensors
                ' field.
                selectNum = 1
                For j = 1 To NOF_SENSORS
                    temp_u16 = temp_definition_ver7(i + 1).sensors And selectNum

                    m = CShort(temp_u16 / mul2(selectNum))
                    dg_table.AddData(m, i, j)
                Next
                dg_table(i, 0, -1) = Language("Temp_Def_" & get_sensor_group(CType(temp_definition_ver7(i + 1).device, Relays), selected_sensors_group)) & " " & selected_sensors_group
            Else
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns a Temp_Sensors_Groups name for a device code, and passes back the digits of its
    ''' Relays name through sensor_num.
    ''' </summary>
    Private Function get_sensor_group(ByVal sensor As Relays, Optional ByRef sensor_num As String = "") As String
        Dim numChars() As Char = {"1", "2", "3", "4", "5", "6", "7", "8", "9", "0"}
        Dim sen As String = ""
        If Table_Version = 70 Or Table_Version = 6 Then
            ' Codes from versions 6 and 70 are shifted onto the numbering of the ranges below. For
            ' example, 10 becomes 18, in the Rad_Heaters range, and 40 becomes 72, in the Tunnels
            ' range.
            If sensor >= 9 And sensor <= 32 Then
                sensor += 8
            ElseIf sensor >= 33 And sensor <= 168 Then
                sensor += 32
            End If
        End If

        If sensor > 0 And sensor <= 168 Then
            ' The suffix starts at the first digit of the enum name, and a name with no digit
            ' leaves sensor_num as it was passed in.
            Dim indexed As Integer = sensor.ToString.IndexOfAny(numChars)
            If indexed > -1 Then sensor_num = sensor.ToString.Substring(indexed)
        End If

        ' These replacements strip the "low" and "_op" fragments from the lowercased suffix.
        sensor_num = sensor_num.ToLower.Replace("low", "")
        sensor_num = sensor_num.ToLower.Replace("_op", "")

        ' Cases are tested in order and the first match wins, so the TUNNEL_OP and TUNNEL_CL case
        ' applies only to codes outside every earlier range.
        Select Case sensor
            Case 1 To 16
                sen = Temp_Sensors_Groups.Heaters.ToString
            Case 17 To 64
                sen = Temp_Sensors_Groups.Rad_Heaters.ToString
            Case 65 To 84
                sen = Temp_Sensors_Groups.Tunnels.ToString
            Case 85 To 94
                sen = Temp_Sensors_Groups.Exh_Fan.ToString
            Case 95 To 109
                sen = Temp_Sensors_Groups.Stir_Fan.ToString
            Case 110 To 113
                sen = Temp_Sensors_Groups.Cool.ToString
            Case 114 To 117
                sen = Temp_Sensors_Groups.Cool_Pad.ToString
            Case 118 To 121
                sen = Temp_Sensors_Groups.Foggers.ToString
            Case 122 To 129
                sen = Temp_Sensors_Groups.Curtains.ToString
            Case 130 To 133
                sen = Temp_Sensors_Groups.Ext_Sys.ToString
            Case Relays.TUNNEL_OP, Relays.TUNNEL_CL
                sen = Temp_Sensors_Groups.Tunnel_Curtain.ToString
            Case Else
                ' In version 7, codes of 168 and above move down by 7 before the cast, so 253
                ' becomes 246, ATTIC. A code that is not an enum value gives its digits.
                If Table_Version = 7 And sensor >= 168 Then
                    sensor = CType(sensor - 7, Relays)
                End If
                sen = CType(sensor, Temp_Sensors_Groups).ToString
        End Select

        Return sen
    End Function
    Public Overrides Sub UpdateStruct(ByRef dg_table As DataGridTable, ByRef dg_display As DataGridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 6 Or Table_Version = 70 Then
            UpdateStructVer6(dg_table, dg_display)
        ElseIf Table_Version = 7 Then
            UpdateStructVer7(dg_table, dg_display)
        End If

    End Sub
    Private Sub UpdateStructVer6(ByVal dg_table As DataGridTable, ByVal dg_display As DataGridDisplay)
        Dim i As Integer
        Dim j As Integer

        Dim selectNum As Short

        For i = 0 To m_intTableTotalRows - 1
            ' Clearing the mask first lets unchecked boxes drop their bits, and because each bit
            ' is then added at most once, the sum acts as a bitwise OR.
            temp_definition(i + 1).Temp_Definition(1) = 0

            For j = 1 To NOF_SENSORS
                ' Any cell text other than "False" or "0" counts as checked.
                If dg_table(i, j, -1) <> "False" And dg_table(i, j, -1) <> "0" Then

                    ' Column j sets bit j − 1, so columns 1 and 3 checked give 1 + 4 = 5. At j =
                    ' 16 the shifted Short is negative, and it still fills the sixteenth bit.
                    selectNum = 1S << (j - 1)
                    temp_definition(i + 1).Temp_Definition(1) = CShort(temp_definition(i + 1).Temp_Definition(1) + selectNum)
                End If
            Next
        Next


    End Sub
    Private Sub UpdateStructVer7(ByVal dg_table As DataGridTable, ByVal dg_display As DataGridDisplay)
        Dim i As Integer
        Dim j As Integer

        Dim selectNum As Integer


        For i = 0 To m_intTableTotalRows - 1
            temp_definition_ver7(i + 1).sensors = 0

            For j = 1 To NOF_SENSORS
                If dg_table(i, j, -1) <> "False" And dg_table(i, j, -1) <> "0" Then

                    ' 2 ^ (j − 1) is computed as a Double and converted to Integer, so with 18
                    ' sensors column 18 adds 131072.
                    selectNum = CInt(2 ^ (j - 1))
                    temp_definition_ver7(i + 1).sensors += selectNum
                End If
            Next
        Next


    End Sub
    ''' <summary>
    ''' Checkbox edits are taken without checks, and no help_array fallback is kept.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DataGridTable)

    End Sub


End Class
