' Holds the controller's temperature-definition table: a list of records, each pairing a relay or
' device code with a bitmask of the temperature sensors assigned to it. CopyData moves the 144
' records between the communication buffer and the list. SetRowsAndColsNum sizes the grid from the
' list, and ConvertDataFromStructureToDataTable then fills it with one check-box column per sensor
' and a row label from GetSensorGroup. UpdateStruct writes edited check boxes back as bitmasks.
' List entry 0 is never shown, and grid row r always maps to list entry r + 1.
Imports System.Windows.Forms.DataGridViewContentAlignment
Imports Ralsator.General_Functions
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio
Imports SolnoLio.Base_Communication
Imports Ralsator.modAckCode

Public Class TempDefinition
    Inherits cPlatinumTable

    Public Structure TempDefinition_Struct

        Public device As Int16
        Public sensors As Integer

    End Structure

    ''' <summary>
    ''' One record per device, filled by CopyData from the buffer; converting back to the buffer
    ''' reads entries 0 to 143 from it.
    ''' </summary>
    Protected m_listStructTemperatureDefinition As New List(Of TempDefinition_Struct)

    ''' <summary>
    ''' Scratch record that CopyData and UpdateStruct fill and read one element at a time.
    ''' </summary>
    Protected m_StructTemperatureDefinition As TempDefinition_Struct 'Temperature definition structure
    Protected NOF_SENSORS As Integer = 9
    ''' <summary>
    ''' Number of records CopyData transfers in each direction.
    ''' </summary>
    Protected m_intNumberOfElementInTempDefinition As Short = 144

    Public Sub New()
        m_intTableCommandID = 53 'TempDef
        Me._ShowColumnsHeader = True
        Me.m_strTableName = "TableName_TempDef"
        Me.enable_send_to = True
        Me.m_StructTemperatureDefinition = New TempDefinition_Struct
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                         Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Record size is the byte length of one device/sensors pair as measured by Len.
        m_intRecordSize = Len(Me.m_StructTemperatureDefinition)

        Me.m_StructTemperatureDefinition = New TempDefinition_Struct

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The pointer is 1-based and ElementConverterA advances it past each field, so device and
        ' then sensors are read or written in this fixed order for every record.
        Dim pointer As Integer = 1
        Dim i As Integer

        'init all data
        If data_direction = DalnoMex.DataDirection.FromBufferToStruct Then m_listStructTemperatureDefinition.Clear()
        For i = 1 To m_intNumberOfElementInTempDefinition
            If data_direction = DalnoMex.DataDirection.FromBufferToStruct Then
                Me.m_StructTemperatureDefinition = New TempDefinition_Struct
            Else
                Me.m_StructTemperatureDefinition = Me.m_listStructTemperatureDefinition(i - 1)
            End If

            ' A failed conversion is swallowed; when reading, that record is then not added, so
            ' the list can end up shorter than 144.
            Try

                DalnoMex.Utilities.ElementConverterA(conv_buf, Me.m_StructTemperatureDefinition.device, data_direction, pointer)
                DalnoMex.Utilities.ElementConverterA(conv_buf, Me.m_StructTemperatureDefinition.sensors, data_direction, pointer)

                If data_direction = DalnoMex.DataDirection.FromBufferToStruct Then

                    m_listStructTemperatureDefinition.Add(Me.m_StructTemperatureDefinition)

                End If

            Catch ex As Exception
            End Try
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.set_ColumnAlignment(0, MiddleLeft)
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_R_Layout1")
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Frozen keeps the label column in view while scrolling across many sensor columns.
        dg_display.TheDataGrid.Columns(0).Frozen = True

        For i = 1 To Me.m_intTableTotalColumns - 1
            ' Each column i is a check box standing for bit i - 1 of the sensors mask, as
            ' UpdateStruct writes it back.
            dg_display.set_ColumnPresentation(i, New DataGridViewCheckBoxCell)
            dg_display.set_ColumnAlignment(i, MiddleCenter)
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_Temp_Deff") & " " & i

        Next
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' Nine sensor columns per analog input card plus the label column; for example, 2 cards
        ' give 19 columns.
        Me.m_intTableTotalColumns = MyBase.NofAnalogInputCards * 9 + 1

        Me.m_intTableTotalRows = 0

        ' Rows are counted from list entry 1 up to the first record whose device is 0, so entry 0
        ' is skipped and the table ends at the first empty slot. For example, devices 5, 12, 0 in
        ' entries 1–3 give 2 rows.
        For i = 1 To 143
            If m_listStructTemperatureDefinition(i).device > 0 Then
                Me.m_intTableTotalRows += 1
            Else
                Exit For
            End If
        Next
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim intRowCounter As Integer
        Dim intColCounter As Integer
        Dim m As Integer = 1
        Dim b As Short
        Dim sensor_num As String = ""
        For intRowCounter = 0 To Me.m_intTableTotalRows - 1

            If m_listStructTemperatureDefinition(intRowCounter + 1).device > 0 Then

                m = 1
                sensor_num = ""

                For intColCounter = 1 To Me.m_intTableTotalColumns - 1

                    b = (m_listStructTemperatureDefinition(intRowCounter + 1).sensors And m) / mul2(m)
                    dg_table.AddData(b, intRowCounter, intColCounter)

                Next

                ' Tunnel curtain relays are labelled by group only; every other device gets the
                ' sensor number from GetSensorGroup appended.
                If m_listStructTemperatureDefinition(intRowCounter + 1).device = Relays.TUNNEL_OP Or
                    m_listStructTemperatureDefinition(intRowCounter + 1).device = Relays.TUNNEL_CL Then

                    dg_table(intRowCounter, 0, -1) = Language("Temp_Def_" & GetSensorGroup(m_listStructTemperatureDefinition(intRowCounter + 1).device, sensor_num))
                Else
                    dg_table(intRowCounter, 0, -1) = Language("Temp_Def_" & GetSensorGroup(m_listStructTemperatureDefinition(intRowCounter + 1).device, sensor_num)) & " " & sensor_num
                End If
            Else
                Exit For
            End If

        Next

    End Sub

    ''' <summary>
    ''' Group names build the Temp_Def_ language keys; the values from 255 up are matched directly
    ''' against device codes by GetSensorGroup's fallback.
    ''' </summary>
    Protected Enum Temp_Sensors_Groups
        None = 0
        Heaters = 1
        Rad_Heaters
        Tunnels
        Exh_Fan
        Stir_Fan
        Cool
        Cool_Pad
        Foggers
        Curtains
        Ext_Sys
        Tunnel_Curtain
        ATTIC = 255
        OUTSIDE
        Third_BROOD
        Second_BROOD
        First_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL_SETTING
    End Enum

    Protected Overridable Function GetSensorGroup(sensor As Int16, Optional ByRef sensor_num As String = "") As String
        Dim sensor_num_array() As Char = {"1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "0"c}
        Dim sgroup As String = "" 'type of sensor(heater ...)
        Dim index_sensor As Integer
        Dim m As Relays = sensor
        ' Only codes 1–170 take a number from their Relays name, namely the text from the first
        ' digit on. For example, a name like X12_OP yields 12_op, which the replacements below
        ' reduce to 12. Other codes leave the caller's sensor_num as passed.
        If m > 0 And m <= 170 Then
            index_sensor = m.ToString.IndexOfAny(sensor_num_array)
            If index_sensor > -1 Then
                sensor_num = m.ToString.Substring(index_sensor)
            End If
        End If
        sensor_num = sensor_num.ToLower.Replace("low", "")
        sensor_num = sensor_num.ToLower.Replace("_op", "")
        Select Case m
            Case 1 To 16
                sgroup = Temp_Sensors_Groups.Heaters.ToString
            Case 17 To 64
                sgroup = Temp_Sensors_Groups.Rad_Heaters.ToString
            Case 65 To 84
                sgroup = Temp_Sensors_Groups.Tunnels.ToString
            Case 85 To 94
                sgroup = Temp_Sensors_Groups.Exh_Fan.ToString
            Case 95 To 109
                sgroup = Temp_Sensors_Groups.Stir_Fan.ToString
            Case 110 To 113
                sgroup = Temp_Sensors_Groups.Cool.ToString
            Case 114 To 117
                sgroup = Temp_Sensors_Groups.Cool_Pad.ToString
            Case 118 To 121
                sgroup = Temp_Sensors_Groups.Foggers.ToString
            Case 122 To 129
                sgroup = Temp_Sensors_Groups.Curtains.ToString
            Case 130 To 133
                sgroup = Temp_Sensors_Groups.Ext_Sys.ToString
            ' This case is checked only after the numeric ranges, so it matches only if those
            ' relay values lie outside 1–133.
            Case Relays.TUNNEL_OP, Relays.TUNNEL_CL
                sgroup = Temp_Sensors_Groups.Tunnel_Curtain.ToString
            Case Else
                ' Remaining codes are named by Temp_Sensors_Groups: 0 gives None, 255–262 give
                ' ATTIC through TUNNEL_SETTING, and an undefined value gives its digits.
                sgroup = CType(sensor, Temp_Sensors_Groups).ToString

        End Select

        Return sgroup
    End Function
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay,
                                      Optional ByRef AbortTransmit As Boolean = False)

        Dim intRowCounter As Integer
        Dim intColCounter As Integer
        Dim base As Integer

        For intRowCounter = 0 To Me.m_intTableTotalRows - 1

            ' Each grid row rebuilds the sensors mask of list entry r + 1 from scratch. The record
            ' is a structure copy, so it is removed and the edited copy is reinserted at the same
            ' index, which keeps the order.
            Me.m_StructTemperatureDefinition = Me.m_listStructTemperatureDefinition(intRowCounter + 1)
            Me.m_listStructTemperatureDefinition.RemoveAt(intRowCounter + 1)
            Me.m_StructTemperatureDefinition.sensors = 0
            For intColCounter = 1 To Me.m_intTableTotalColumns - 1
                ' A cell counts as checked unless it reads False or 0. Column c sets bit c - 1;
                ' for example, columns 1 and 3 checked give 1 + 4 = 5.
                If dg_table(intRowCounter, intColCounter, -1) <> "False" And dg_table(intRowCounter, intColCounter, -1) <> "0" Then
                    base = 2 ^ (intColCounter - 1)
                    Me.m_StructTemperatureDefinition.sensors += base
                End If
            Next

            Me.m_listStructTemperatureDefinition.Insert(intRowCounter + 1, Me.m_StructTemperatureDefinition)

        Next

    End Sub

#Region "Data validation."

    ''' <summary>
    ''' No per-cell checks are made: any edit is accepted and later read by UpdateStruct as checked
    ''' or not.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, col_num As Integer,
                                         ByRef dg_table As datagridTable)

    End Sub

#End Region


End Class
