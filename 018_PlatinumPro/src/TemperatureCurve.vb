' Keeps a day-by-day temperature curve table and moves it between a record buffer (conv_buf), a
' list of per-day structures, and an editable grid with a chart that can be dragged. There are two
' record layouts: one for table versions 1 and 2, and a wider one with a tunnel high alarm for
' every other version. The shared Object field m_objTemperatureCurve holds the record being worked
' on, so every method reaches record fields through late binding. Data moves from CopyData (buffer
' and list) to ConvertDataFromStructureToDataTable (list to grid), then through ValueValidation
' for each edited cell, then UpdateStruct (grid back to list). The column layout depends on table
' version, ventilation mode and the number of connected floor-heat relays, and each list keeps an
' empty record at index 0, so grid row i is list item i + 1.
#Region " Imports "

Option Explicit On


Imports DalnoMex
Imports Ralsator


#End Region

#Region " TemperatureCurve_Struct "


''' <summary>
''' Many members used here, such as conv_buf, help_array, m_intTableTotalColumns, m_objProgramSetup,
''' m_objChart, Language, TempToView and TempToTransmit, are not declared in this class. They come
''' from cPlatinumProTable or the imported namespaces, and every method below relies on them.
''' </summary>
Public Class TemperatureCurve
    Inherits cPlatinumProTable

#Region " ------------- Members ------------------"
    ''' <summary>
    ''' Records for table versions 1 and 2. UpdateStruct puts an empty record at index 0, and
    ''' ConvertDataFromStructureToDataTable reads grid row i from item i + 1. CopyDataOld walks
    ''' items 0 through m_intTableTotalRows, which is 16 items with the default 15 rows.
    ''' </summary>
    Private m_listStructTemperatureCurve As New List(Of TemperatureCurve_Struct)
    ''' <summary>
    ''' Records for every table version other than 1 and 2. Like the list above, it has a
    ''' placeholder at index 0, grid rows at 1..15, and CopyData3 walks indices 0..15.
    ''' </summary>
    Private m_listStructTemperatureCurve_Ver3 As New List(Of TemperatureCurve_Struct_Ver3)


    ''' <summary>
    ''' Holds one boxed record of either structure, so the same code serves both layouts. Members
    ''' such as .Day or .Tun_Hi_Alarm are looked up at run time. A field the current structure lacks
    ''' therefore fails only when that line runs, not at compile time.
    ''' </summary>
    Private m_objTemperatureCurve As Object
    ''' <summary>
    ''' Grid table kept by LoadChart so that the chart's MouseUp handler, ChangeChartValues, can
    ''' write dragged point values back into the cells and validate them.
    ''' </summary>
    Private my_dt As datagridTable
#End Region

#Region " ------------- Structure ------------------"
    ''' <summary>
    ''' Record layout for table versions 1 and 2. CopyDataOld always moves Day and the five
    ''' temperatures, moves the two floor heat values only from version 2, and never moves
    ''' DiviceNumber.
    ''' </summary>
    Structure TemperatureCurve_Struct
        Public Day As Int16
        Public Vent As Single
        Public Heat As Single
        Public Cool As Single
        Public Lo_Alarm As Single
        Public Hi_Alarm As Single
        ''' <summary>
        ''' In a VB Structure, members declared with Dim are Public, so the converters and
        ''' UpdateStruct can set these floor heat values directly, the same as the Public fields.
        ''' </summary>
        Dim floorVarHeat1 As Single
        Dim floorVarHeat2 As Single
        Public DiviceNumber As Int16
    End Structure
    ''' <summary>
    ''' Record layout for every other table version. It inserts Tun_Hi_Alarm after Hi_Alarm, and
    ''' CopyData3 always moves both floor heat values after it. CopyData3 does not move DiviceNumber
    ''' either.
    ''' </summary>
    Structure TemperatureCurve_Struct_Ver3
        Public Day As Int16
        Public Vent As Single
        Public Heat As Single
        Public Cool As Single
        Public Lo_Alarm As Single
        Public Hi_Alarm As Single
        Public Tun_Hi_Alarm As Single
        Dim floorVarHeat1 As Single
        Dim floorVarHeat2 As Single
        Public DiviceNumber As Int16
    End Structure
#End Region

#Region " ------------- Constants ------------------"

    ''' <summary>
    ''' Temperature limits used by ValueValidation and LoadChart, always passed through TempToView
    ''' before use. MIN_TEMP_NEW replaces MIN_TEMP as the lower bound in auto mode of versions 1 and
    ''' 2, and in later versions when MemoryVersion is 17 or above.
    ''' </summary>
    Const MIN_TEMP As Single = 0.5
    Const MAX_TEMP As Single = 50
    Const MIN_TEMP_NEW As Single = -20

#End Region

#Region " ------------- Columns Index ---------------"

    ''' <summary>
    ''' Grid column positions, named after the auto-mode layout. In manual mode, columns 2 and 3
    ''' hold the low and high alarms, and in later versions column 4 holds the tunnel high alarm.
    ''' Floor heat columns start at TUN_HI_COL in versions 1 and 2 and at TUN_HI_COL + 1 in later
    ''' versions, because column 6 then holds Tun_Hi_Alarm.
    ''' </summary>
    Const DAY_COL As Byte = 0
    Const TARGET_COL As Byte = 1
    Const HEAT_COL As Byte = 2
    Const TUNNEL_COL As Byte = 3
    Const LOW_ALARM_COL As Byte = 4
    Const HI_ALARM_COL As Byte = 5
    Const TUN_HI_COL As Byte = 6
#End Region

#Region " ------------------ Constructors ------------------"

    'Constructor
    Public Sub New()
        ' Table settings for the base class. The 15 here is the number of grid rows;
        ' SetRowsAndColsNum sets it again, and CopyData uses it as an inclusive loop bound, so one
        ' more record than grid rows is copied.
        m_intTableCommandID = 29
        _ShowColumnsHeader = True
        enable_send_to = True
        m_intTableTotalRows = 15
        m_boolUseGraph = True
    End Sub

#End Region

#Region " ------------- cPlatinumProTable Overridden ------------------"
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The record size follows MemoryVersion: 17 or above selects the wider layout with
        ' Tun_Hi_Alarm. CopyData chooses its layout from Table_Version instead, so m_intRecordSize
        ' matches the fields copied only when both settings select the same structure.
        If (MyBase.MemoryVersion >= 17) Then
            m_objTemperatureCurve = New TemperatureCurve_Struct_Ver3
        Else
            m_objTemperatureCurve = New TemperatureCurve_Struct
        End If

        m_intRecordSize = Len(m_objTemperatureCurve)
    End Sub


    ''' <summary>
    ''' Dispatches on Table_Version: 1 and 2 use the original layout, and any other value uses the
    ''' wider one. data_direction decides whether values flow from conv_buf into a record list
    ''' (ToTable) or from the list into conv_buf.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)


        Select Case MyBase.Table_Version

            Case 1, 2

                CopyDataOld(data_direction)

            Case Else

                CopyData3(data_direction)

        End Select


    End Sub

    ''' <summary>
    ''' Copies the version 1 and 2 records. Reading builds new records and appends them; writing
    ''' reads each stored record by index, so writing needs the list filled first, by an earlier
    ''' read or by UpdateStruct.
    ''' </summary>
    Private Sub CopyDataOld(ByVal data_direction As DataDirection)

        'DAY_CURVE	Table	.	SUITCASE_TABLE(1)	Time curve for the DAY table (Version 1)(17 entries)


        Dim RowIndex As Int32 = 1

        ' The bound is inclusive. With 15 rows, j runs from 0 to 15, covering 16 records: the
        ' placeholder plus one per grid row. When writing, Item(j) throws if the list holds fewer
        ' than 16 items.
        For j = 0 To m_intTableTotalRows

            ' On read, each pass starts from a fresh zeroed record. On write, it takes the stored
            ' record, whose fields feed conv_buf.
            If (data_direction = DataDirection.ToTable) Then
                m_objTemperatureCurve = New TemperatureCurve_Struct

            Else
                m_objTemperatureCurve = m_listStructTemperatureCurve.Item(j)
            End If

            ' Each field goes through ElementConverterA in the structure's own field order, with
            ' the same conv_buf and RowIndex. Moving or removing a call changes which buffer value
            ' lands in which field.
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Day, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Vent, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Heat, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Cool, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Lo_Alarm, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Hi_Alarm, data_direction, RowIndex)

            ' Version 1 records carry only Day and five temperatures. Version 2 adds the two floor
            ' heat values, so the same loop handles both versions.
            If (MyBase.Table_Version >= 2) Then
                Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.floorVarHeat1, data_direction, RowIndex)
                Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.floorVarHeat2, data_direction, RowIndex)
            End If


            ' Only the read direction appends. The list is not cleared here, so reading into a
            ' list that already holds records adds the new ones after the old ones, and grid row i
            ' then still reads item i + 1.
            If (data_direction = DataDirection.ToTable) Then

                m_listStructTemperatureCurve.Add(m_objTemperatureCurve)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Copies records in the wider layout. The flow matches CopyDataOld, except that Tun_Hi_Alarm
    ''' and both floor heat values are moved for every record.
    ''' </summary>
    Private Sub CopyData3(ByVal data_direction As DataDirection)

        ' MODE_5_DAY_CURVE	Table   .	SUITCASE_TABLE(1)	Time curve for the Mode3

        Dim RowIndex As Int32 = 1

        ' The same inclusive bound as CopyDataOld: indices 0..15 with 15 rows. Writing needs at
        ' least 16 records in m_listStructTemperatureCurve_Ver3.
        For j = 0 To m_intTableTotalRows

            If (data_direction = DataDirection.ToTable) Then

                m_objTemperatureCurve = New TemperatureCurve_Struct_Ver3

            Else
                m_objTemperatureCurve = m_listStructTemperatureCurve_Ver3.Item(j)
            End If

            ' The field order is fixed: Day, the five temperatures, Tun_Hi_Alarm, then the two
            ' floor heat values. The calls must stay in this order for the buffer and the
            ' structure to line up.
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Day, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Vent, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Heat, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Cool, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Lo_Alarm, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Hi_Alarm, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.Tun_Hi_Alarm, data_direction, RowIndex)

            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.floorVarHeat1, data_direction, RowIndex)
            Utilities.ElementConverterA(conv_buf, m_objTemperatureCurve.floorVarHeat2, data_direction, RowIndex)


            If (data_direction = DataDirection.ToTable) Then


                ' Read records are appended without clearing the list first, the same as in
                ' CopyDataOld.
                m_listStructTemperatureCurve_Ver3.Add(m_objTemperatureCurve)
            End If

        Next

    End Sub
    ' -----------------------------------------------------------------------------------------
    '
    '
    '  This Function present the correct data in the Display Grid. The table will be
    '  present according to the specific table.
    '
    ' -----------------------------------------------------------------------------------------

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean


        ' Every column up to m_intTableTotalColumns is centred. That count is set by
        ' SetRowsAndColsNum, and every column index used below has to fall inside it.
        dg_display.CaptionText = m_strTableCaption

        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Headers and number formats are chosen by Table_Version, then by ventilation mode, then
        ' by floor heat relay count. The same choices drive SetRowsAndColsNum, both converters and
        ' ValueValidation, so a layout change must be made in all of them.
        Select Case MyBase.Table_Version

            Case 1, 2

                ' Auto mode in versions 1 and 2 has six value columns, 0..5. Day shows as a whole
                ' number and the five temperatures with one decimal.
                If (m_objProgramSetup.VentMode = VentMode.Auto) Then

                    dg_display.TheDataGrid.Columns(DAY_COL).HeaderText = Language("PP_Day").ToString
                    dg_display.TheDataGrid.Columns(TARGET_COL).HeaderText = Language("PP_Temp_Curve1").ToString
                    dg_display.TheDataGrid.Columns(HEAT_COL).HeaderText = Language("PP_Temp_Curve2").ToString
                    dg_display.TheDataGrid.Columns(TUNNEL_COL).HeaderText = Language("PP_Temp_Curve3").ToString
                    dg_display.TheDataGrid.Columns(LOW_ALARM_COL).HeaderText = Language("PP_Temp_Curve4").ToString
                    dg_display.TheDataGrid.Columns(HI_ALARM_COL).HeaderText = Language("PP_Temp_Curve5").ToString


                    dg_display.ColumnFormat(0) = "{0:0}"
                    dg_display.ColumnFormat(1) = "{0:0.0}"
                    dg_display.ColumnFormat(2) = "{0:0.0}"
                    dg_display.ColumnFormat(3) = "{0:0.0}"
                    dg_display.ColumnFormat(4) = "{0:0.0}"
                    dg_display.ColumnFormat(5) = "{0:0.0}"

                    ' Floor heat columns appear only for NVENT and INLINE, and only from version
                    ' 2. With one connected relay, column 6 shows a header with that relay's
                    ' device number; with two relays, columns 6 and 7 get fixed headers. Any other
                    ' count adds no header.
                    If (MyBase.Table_Version >= 2) And ((m_enumPlatinumType = ePlatinumType.NVENT) Or (m_enumPlatinumType = ePlatinumType.INLINE)) Then
                        Select Case MyBase.m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("FloorHeat", TypeOfIO.Relay)

                            Case 1
                                dg_display.TheDataGrid.Columns(TUN_HI_COL).HeaderText = Language("PP_FloorHeat").ToString & " " & MyBase.m_objDevicesGroupsManager.ConnectedDeviceNumber("FloorHeat")
                                dg_display.ColumnFormat(6) = "{0:0.0}"

                            Case 2
                                dg_display.TheDataGrid.Columns(TUN_HI_COL).HeaderText = Language("PP_FloorHeat1").ToString
                                dg_display.ColumnFormat(6) = "{0:0.0}"
                                dg_display.TheDataGrid.Columns(TUN_HI_COL + 1).HeaderText = Language("PP_FloorHeat2").ToString
                                dg_display.ColumnFormat(7) = "{0:0.0}"
                        End Select

                    End If


                Else 'MODE_3

                    ' Manual mode shows four columns: day, target, then the low and high alarms in
                    ' the HEAT_COL and TUNNEL_COL positions. This is why the Curve4 and Curve5
                    ' headers move here.
                    dg_display.TheDataGrid.Columns(DAY_COL).HeaderText = Language("PP_Day").ToString
                    dg_display.TheDataGrid.Columns(TARGET_COL).HeaderText = Language("PP_Temp_CurveS1").ToString
                    dg_display.TheDataGrid.Columns(HEAT_COL).HeaderText = Language("PP_Temp_Curve4").ToString
                    dg_display.TheDataGrid.Columns(TUNNEL_COL).HeaderText = Language("PP_Temp_Curve5").ToString

                    dg_display.ColumnFormat(0) = "{0:0}"
                    dg_display.ColumnFormat(1) = "{0:0.0}"
                    dg_display.ColumnFormat(2) = "{0:0.0}"
                    dg_display.ColumnFormat(3) = "{0:0.0}"

                End If

            Case Else

                ' Later versions in auto mode have seven columns, with the tunnel high alarm in
                ' column 6. The heat header gets the OFF text appended.
                If (m_objProgramSetup.VentMode = VentMode.Auto) Then

                    dg_display.TheDataGrid.Columns(DAY_COL).HeaderText = Language("PP_Day").ToString
                    dg_display.TheDataGrid.Columns(TARGET_COL).HeaderText = Language("PP_Temp_Curve1").ToString
                    dg_display.TheDataGrid.Columns(HEAT_COL).HeaderText = Language("PP_Temp_Curve2").ToString & " " & Language("PP_OFF").ToString
                    dg_display.TheDataGrid.Columns(TUNNEL_COL).HeaderText = Language("PP_Temp_Curve3").ToString
                    dg_display.TheDataGrid.Columns(LOW_ALARM_COL).HeaderText = Language("PP_Temp_Curve4").ToString
                    dg_display.TheDataGrid.Columns(HI_ALARM_COL).HeaderText = Language("PP_Temp_Curve5").ToString
                    dg_display.TheDataGrid.Columns(TUN_HI_COL).HeaderText = Language("PP_Temp_Curve6").ToString

                    dg_display.ColumnFormat(0) = "{0:0}"
                    dg_display.ColumnFormat(1) = "{0:0.0}"
                    dg_display.ColumnFormat(2) = "{0:0.0}"
                    dg_display.ColumnFormat(3) = "{0:0.0}"
                    dg_display.ColumnFormat(4) = "{0:0.0}"
                    dg_display.ColumnFormat(5) = "{0:0.0}"
                    dg_display.ColumnFormat(6) = "{0:0.0}"

                    ' There is no Table_Version test here, unlike the branch above. Floor heat
                    ' sits one column further right (7, and 8 with two relays), because column 6
                    ' already holds the tunnel high alarm.
                    If ((m_enumPlatinumType = ePlatinumType.NVENT) Or (m_enumPlatinumType = ePlatinumType.INLINE)) Then
                        Select Case MyBase.m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("FloorHeat", TypeOfIO.Relay)

                            Case 1
                                dg_display.TheDataGrid.Columns(TUN_HI_COL + 1).HeaderText = Language("PP_FloorHeat").ToString & " " & MyBase.m_objDevicesGroupsManager.ConnectedDeviceNumber("FloorHeat")
                                dg_display.ColumnFormat(TUN_HI_COL + 1) = "{0:0.0}"

                            Case 2
                                dg_display.TheDataGrid.Columns(TUN_HI_COL + 1).HeaderText = Language("PP_FloorHeat1").ToString
                                dg_display.ColumnFormat(TUN_HI_COL + 1) = "{0:0.0}"
                                dg_display.TheDataGrid.Columns(TUN_HI_COL + 1 + 1).HeaderText = Language("PP_FloorHeat2").ToString
                                dg_display.ColumnFormat(TUN_HI_COL + 1 + 1) = "{0:0.0}"
                        End Select

                    End If


                Else 'MODE_3

                    ' Manual mode in later versions has five columns. Column 4, the LOW_ALARM_COL
                    ' position, shows the tunnel high alarm, matching both converters.
                    dg_display.TheDataGrid.Columns(DAY_COL).HeaderText = Language("PP_Day").ToString
                    dg_display.TheDataGrid.Columns(TARGET_COL).HeaderText = Language("PP_Temp_CurveS1").ToString
                    dg_display.TheDataGrid.Columns(HEAT_COL).HeaderText = Language("PP_Temp_Curve4").ToString
                    dg_display.TheDataGrid.Columns(TUNNEL_COL).HeaderText = Language("PP_Temp_Curve5").ToString
                    dg_display.TheDataGrid.Columns(LOW_ALARM_COL).HeaderText = Language("PP_Temp_Curve6").ToString

                    dg_display.ColumnFormat(0) = "{0:0}"
                    dg_display.ColumnFormat(1) = "{0:0.0}"
                    dg_display.ColumnFormat(2) = "{0:0.0}"
                    dg_display.ColumnFormat(3) = "{0:0.0}"
                    dg_display.ColumnFormat(4) = "{0:0.0}"

                End If


        End Select

        ' Returns True on every path.
        Return True

    End Function



    ' -----------------------------------------------------------------------------------------
    '
    ' Changing  - set the amount of rows in the table.
    '             set the amount of columns in the Display table.
    '
    ' Parameters - None
    '
    ' Returns    - Nothing
    '
    '------------------------------------------------------------------------------------------
    Public Overrides Sub SetRowsAndColsNum()

        ' Always 15 grid rows. The record lists and the buffer hold one more record, because of
        ' the placeholder at index 0.
        m_intTableTotalRows = 15

        Select Case MyBase.Table_Version

            Case 1, 2

                If (m_objProgramSetup.VentMode = VentMode.Auto) Then

                    ' Six base columns, plus one per connected floor heat relay for NVENT or
                    ' INLINE from version 2. For example, version 2 with INLINE and two relays
                    ' gives 6 + 2 = 8 columns, indices 0..7, which is what PrepareGridForDisplay
                    ' and the converters address.
                    m_intTableTotalColumns = 6
                    If (MyBase.Table_Version >= 2) And ((m_enumPlatinumType = ePlatinumType.NVENT) Or (m_enumPlatinumType = ePlatinumType.INLINE)) Then
                        ' Whatever count the devices manager returns is added here. The display
                        ' and both converters only fill the cases of one or two relays.
                        m_intTableTotalColumns += m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("FloorHeat", TypeOfIO.Relay)
                    End If

                Else 'MODE_3
                    ' Manual mode: day, target and the two alarms.
                    m_intTableTotalColumns = 4
                End If

            Case Else

                If (m_objProgramSetup.VentMode = VentMode.Auto) Then

                    ' Seven base columns, because Tun_Hi_Alarm takes column 6. For example, NVENT
                    ' with one relay gives 7 + 1 = 8 columns, with the floor heat value in column
                    ' 7.
                    m_intTableTotalColumns = 7
                    If (MyBase.Table_Version >= 2) And ((m_enumPlatinumType = ePlatinumType.NVENT) Or (m_enumPlatinumType = ePlatinumType.INLINE)) Then
                        m_intTableTotalColumns += m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("FloorHeat", TypeOfIO.Relay)
                    End If

                Else 'MODE_3
                    ' Manual mode in later versions adds the tunnel high alarm as a fifth column.
                    m_intTableTotalColumns = 5
                End If

        End Select


    End Sub


    ''' <summary>
    ''' Fills grid rows 0..m_intTableTotalRows-1 from list items 1..m_intTableTotalRows, skipping
    ''' the placeholder at index 0. Day is copied as stored, and each temperature goes through
    ''' TempToView. Afterwards, UpdateHelpArray copies the grid into help_array, which
    ''' ValueValidation treats as the last accepted value of every cell.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Select Case MyBase.Table_Version

            Case 1, 2

                For i As Int32 = 0 To (m_intTableTotalRows - 1)

                    ' Row i reads item i + 1. With 15 rows, that is items 1..15, so the list needs
                    ' at least 16 records.
                    m_objTemperatureCurve = Me.m_listStructTemperatureCurve.Item(i + 1)
                    If (m_objProgramSetup.VentMode = VentMode.Auto) Then


                        dg_table.AddData(m_objTemperatureCurve.Day, i, DAY_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Vent, False), i, TARGET_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Heat, False), i, HEAT_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Cool, False), i, TUNNEL_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Lo_Alarm, False), i, LOW_ALARM_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Hi_Alarm, False), i, HI_ALARM_COL)

                        If (MyBase.Table_Version >= 2) And ((m_enumPlatinumType = ePlatinumType.NVENT) Or (m_enumPlatinumType = ePlatinumType.INLINE)) Then
                            Select Case MyBase.m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("FloorHeat", TypeOfIO.Relay)

                                Case 1
                                    ' With a single floor heat relay, device number 1 shows
                                    ' floorVarHeat1, and any other number shows floorVarHeat2,
                                    ' both in the one floor column. UpdateStruct writes it back
                                    ' using the same rule.
                                    If (m_objDevicesGroupsManager.ConnectedDeviceNumber("FloorHeat") = 1) Then
                                        dg_table.AddData(TempToView(m_objTemperatureCurve.floorVarHeat1, False), i, TUN_HI_COL)
                                    Else
                                        dg_table.AddData(TempToView(m_objTemperatureCurve.floorVarHeat2, False), i, TUN_HI_COL)
                                    End If

                                Case 2
                                    dg_table.AddData(TempToView(m_objTemperatureCurve.floorVarHeat1, False), i, TUN_HI_COL)
                                    dg_table.AddData(TempToView(m_objTemperatureCurve.floorVarHeat2, False), i, TUN_HI_COL + 1)

                            End Select
                        End If

                    Else 'MODE_3

                        ' Manual mode shows only the target and the two alarms. Heat and Cool stay
                        ' in the record but are not displayed.
                        dg_table.AddData(m_objTemperatureCurve.Day, i, DAY_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Vent, False), i, TARGET_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Lo_Alarm, False), i, HEAT_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Hi_Alarm, False), i, TUNNEL_COL)

                    End If

                Next

            Case Else

                For i As Int32 = 0 To (m_intTableTotalRows - 1)

                    ' The same i + 1 offset as above, into the wider record list.
                    m_objTemperatureCurve = Me.m_listStructTemperatureCurve_Ver3.Item(i + 1)
                    If (m_objProgramSetup.VentMode = VentMode.Auto) Then


                        dg_table.AddData(m_objTemperatureCurve.Day, i, DAY_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Vent, False), i, TARGET_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Heat, False), i, HEAT_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Cool, False), i, TUNNEL_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Lo_Alarm, False), i, LOW_ALARM_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Hi_Alarm, False), i, HI_ALARM_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Tun_Hi_Alarm, False), i, TUN_HI_COL)


                        ' The floor heat values are shifted one column right of the versions 1 and
                        ' 2 layout, because Tun_Hi_Alarm takes TUN_HI_COL.
                        If ((m_enumPlatinumType = ePlatinumType.NVENT) Or (m_enumPlatinumType = ePlatinumType.INLINE)) Then
                            Select Case MyBase.m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("FloorHeat", TypeOfIO.Relay)

                                Case 1
                                    If (m_objDevicesGroupsManager.ConnectedDeviceNumber("FloorHeat") = 1) Then
                                        dg_table.AddData(TempToView(m_objTemperatureCurve.floorVarHeat1, False), i, TUN_HI_COL + 1)
                                    Else
                                        dg_table.AddData(TempToView(m_objTemperatureCurve.floorVarHeat2, False), i, TUN_HI_COL + 1)
                                    End If

                                Case 2
                                    dg_table.AddData(TempToView(m_objTemperatureCurve.floorVarHeat1, False), i, TUN_HI_COL + 1)
                                    dg_table.AddData(TempToView(m_objTemperatureCurve.floorVarHeat2, False), i, TUN_HI_COL + 2)

                            End Select
                        End If

                    Else 'MODE_3

                        ' Manual mode puts the alarms in columns 2 and 3 and the tunnel high alarm
                        ' in column 4, matching PrepareGridForDisplay.
                        dg_table.AddData(m_objTemperatureCurve.Day, i, DAY_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Vent, False), i, TARGET_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Lo_Alarm, False), i, HEAT_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Hi_Alarm, False), i, TUNNEL_COL)
                        dg_table.AddData(TempToView(m_objTemperatureCurve.Tun_Hi_Alarm, False), i, TUNNEL_COL + 1)

                    End If

                Next

        End Select
        'Update Help array with the new values from the data table
        UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Rebuilds the record list from the grid: a placeholder at index 0, then one new record per
    ''' grid row, with temperatures converted by TempToTransmit. Fields the current mode does not
    ''' show keep the structure default of 0, as do Heat and Cool in manual mode and the second
    ''' floor value with one relay. AbortTransmit is not set in this method.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case MyBase.Table_Version

            Case 1, 2

                Utilities.DisposeObject(Me.m_listStructTemperatureCurve)
                ' The list is replaced by a new empty one, so no records from an earlier read or
                ' build remain.
                m_listStructTemperatureCurve = New List(Of TemperatureCurve_Struct)

                m_objTemperatureCurve = New TemperatureCurve_Struct
                ' The placeholder at index 0 keeps grid row i at list index i + 1, as
                ' ConvertDataFromStructureToDataTable and CopyDataOld expect.
                m_listStructTemperatureCurve.Add(m_objTemperatureCurve)

                For i As Int32 = 0 To (m_intTableTotalRows - 1)

                    ' A fresh record for each row, so any field not assigned below stays at 0
                    ' rather than carrying over from the previous row.
                    m_objTemperatureCurve = New TemperatureCurve_Struct

                    If (m_objProgramSetup.VentMode = VentMode.Auto) Then

                        ' CShort and CSng throw on a cell that does not convert. ValueValidation
                        ' restores non-numeric entries from help_array, so cells that passed it
                        ' convert.
                        Me.m_objTemperatureCurve.Day = CShort(dg_table(i, DAY_COL))
                        Me.m_objTemperatureCurve.Vent = TempToTransmit(CSng(dg_table(i, TARGET_COL)))
                        Me.m_objTemperatureCurve.Heat = TempToTransmit(CSng(dg_table(i, HEAT_COL)))
                        Me.m_objTemperatureCurve.Cool = TempToTransmit(CSng(dg_table(i, TUNNEL_COL)))
                        Me.m_objTemperatureCurve.Lo_Alarm = TempToTransmit(CSng(dg_table(i, LOW_ALARM_COL)))
                        Me.m_objTemperatureCurve.Hi_Alarm = TempToTransmit(CSng(dg_table(i, HI_ALARM_COL)))

                        If (MyBase.Table_Version >= 2) And ((m_enumPlatinumType = ePlatinumType.NVENT) Or (m_enumPlatinumType = ePlatinumType.INLINE)) Then
                            Select Case MyBase.m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("FloorHeat", TypeOfIO.Relay)

                                Case 1
                                    ' The single-relay mapping mirrors the converter: device 1
                                    ' fills floorVarHeat1, and any other device fills
                                    ' floorVarHeat2, both read from the one floor column.
                                    If (m_objDevicesGroupsManager.ConnectedDeviceNumber("FloorHeat") = 1) Then
                                        Me.m_objTemperatureCurve.floorVarHeat1 = TempToTransmit(CSng(dg_table(i, TUN_HI_COL)))
                                    Else
                                        Me.m_objTemperatureCurve.floorVarHeat2 = TempToTransmit(CSng(dg_table(i, TUN_HI_COL)))
                                    End If

                                Case 2
                                    Me.m_objTemperatureCurve.floorVarHeat1 = TempToTransmit(CSng(dg_table(i, TUN_HI_COL)))
                                    Me.m_objTemperatureCurve.floorVarHeat2 = TempToTransmit(CSng(dg_table(i, (TUN_HI_COL + 1))))

                            End Select
                        End If


                    Else 'MODE_3

                        ' Manual mode reads the alarms from columns 2 and 3, and leaves Heat and
                        ' Cool at 0.
                        Me.m_objTemperatureCurve.Day = CShort(dg_table(i, DAY_COL))
                        Me.m_objTemperatureCurve.Vent = TempToTransmit(CSng(dg_table(i, TARGET_COL)))
                        Me.m_objTemperatureCurve.Lo_Alarm = TempToTransmit(CSng(dg_table(i, HEAT_COL)))
                        Me.m_objTemperatureCurve.Hi_Alarm = TempToTransmit(CSng(dg_table(i, TUNNEL_COL)))

                    End If

                    Me.m_listStructTemperatureCurve.Add(m_objTemperatureCurve)

                Next

            Case Else

                Utilities.DisposeObject(Me.m_listStructTemperatureCurve_Ver3)
                m_listStructTemperatureCurve_Ver3 = New List(Of TemperatureCurve_Struct_Ver3)

                m_objTemperatureCurve = New TemperatureCurve_Struct_Ver3
                ' Placeholder at index 0, as in the branch above.
                m_listStructTemperatureCurve_Ver3.Add(m_objTemperatureCurve)

                For i As Int32 = 0 To (m_intTableTotalRows - 1)

                    m_objTemperatureCurve = New TemperatureCurve_Struct_Ver3

                    If (m_objProgramSetup.VentMode = VentMode.Auto) Then

                        Me.m_objTemperatureCurve.Day = CShort(dg_table(i, DAY_COL))
                        Me.m_objTemperatureCurve.Vent = TempToTransmit(CSng(dg_table(i, TARGET_COL)))
                        Me.m_objTemperatureCurve.Heat = TempToTransmit(CSng(dg_table(i, HEAT_COL)))
                        Me.m_objTemperatureCurve.Cool = TempToTransmit(CSng(dg_table(i, TUNNEL_COL)))
                        Me.m_objTemperatureCurve.Lo_Alarm = TempToTransmit(CSng(dg_table(i, LOW_ALARM_COL)))
                        Me.m_objTemperatureCurve.Hi_Alarm = TempToTransmit(CSng(dg_table(i, HI_ALARM_COL)))
                        ' Tun_Hi_Alarm comes from column 6 in auto mode, which pushes the floor
                        ' heat columns to 7 and 8.
                        Me.m_objTemperatureCurve.Tun_Hi_Alarm = TempToTransmit(CSng(dg_table(i, TUN_HI_COL)))

                        If ((m_enumPlatinumType = ePlatinumType.NVENT) Or (m_enumPlatinumType = ePlatinumType.INLINE)) Then
                            Select Case MyBase.m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("FloorHeat", TypeOfIO.Relay)

                                Case 1
                                    If (m_objDevicesGroupsManager.ConnectedDeviceNumber("FloorHeat") = 1) Then
                                        ' The single-relay rule again, read from column 7 instead
                                        ' of column 6.
                                        Me.m_objTemperatureCurve.floorVarHeat1 = TempToTransmit(CSng(dg_table(i, TUN_HI_COL + 1)))
                                    Else
                                        Me.m_objTemperatureCurve.floorVarHeat2 = TempToTransmit(CSng(dg_table(i, TUN_HI_COL + 1)))
                                    End If

                                Case 2
                                    Me.m_objTemperatureCurve.floorVarHeat1 = TempToTransmit(CSng(dg_table(i, (TUN_HI_COL + 1))))
                                    Me.m_objTemperatureCurve.floorVarHeat2 = TempToTransmit(CSng(dg_table(i, (TUN_HI_COL + 1 + 1))))

                            End Select
                        End If


                    Else 'MODE_3

                        Me.m_objTemperatureCurve.Day = CShort(dg_table(i, DAY_COL))
                        Me.m_objTemperatureCurve.Vent = TempToTransmit(CSng(dg_table(i, TARGET_COL)))
                        Me.m_objTemperatureCurve.Lo_Alarm = TempToTransmit(CSng(dg_table(i, HEAT_COL)))
                        Me.m_objTemperatureCurve.Hi_Alarm = TempToTransmit(CSng(dg_table(i, TUNNEL_COL)))
                        ' Manual mode in later versions reads the tunnel high alarm from column 4.
                        Me.m_objTemperatureCurve.Tun_Hi_Alarm = TempToTransmit(CSng(dg_table(i, TUNNEL_COL + 1)))

                    End If

                    Me.m_listStructTemperatureCurve_Ver3.Add(m_objTemperatureCurve)

                Next

        End Select

    End Sub

    ''' <summary>
    ''' Checks one edited cell against help_array. A rejected value is replaced by the help_array
    ''' value; an accepted one is copied into help_array. Most cases test their own range and exit.
    ''' The day and floor heat columns, and any column matching no case, only set min_value and
    ''' max_value and fall through to the shared check at the end.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        ' Both limits stay 0 for a column that no case matches, and the shared final check then
        ' runs with both bounds at 0.
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_value As Object
        Dim j As Integer


        '****************************************** Check the new value in the help array  ******************************************
        new_value = dg_table(row_num, col_num)

        ' An emptied cell gets its last accepted value back with no message.
        If (new_value.ToString() = "") Then 'Empty cell
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' A value that fails CheckMinus or IsNumeric is also restored silently, before any range
        ' check. This keeps later Val and CSng conversions on numeric text.
        If ((Utilities.CheckMinus(new_value) = False) Or (IsNumeric(new_value) = False)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case MyBase.Table_Version


            Case 1, 2
                ' Manual mode in versions 1 and 2. Columns 1..3 are target, low alarm and high
                ' alarm, and the rules keep column 2 at or below the target and column 3 at or
                ' above it.
                If (m_objProgramSetup.VentMode = VentMode.Manual) Then 'MODE3

                    Select Case col_num
                        Case DAY_COL    'DAY_CURVE(1)
                            min_value = -2
                            max_value = 999
                            ' A day of 0 sets every cell of the row, in both the grid and
                            ' help_array, to 0. The 0 then lies inside -2..999 at the shared final
                            ' check.
                            If (new_value = 0) Then

                                For j = 0 To (m_intTableTotalColumns - 1)
                                    dg_table(row_num, j) = 0
                                    help_array(row_num, j) = 0
                                Next

                            End If

                        ' The target is limited to MIN_TEMP..MAX_TEMP in view units, then pushes
                        ' its neighbours. For example, with 23 in column 2 and 27 in column 3,
                        ' entering 22 lowers column 2 to 22, and entering 28 raises column 3 to
                        ' 28. Only the edited cell can trigger the range message.
                        Case TARGET_COL    'DAY_CURVE(2)
                            min_value = TempToView(MIN_TEMP, False)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, HEAT_COL))) Then
                                    dg_table(row_num, HEAT_COL) = new_value
                                    help_array(row_num, HEAT_COL) = new_value
                                End If

                                If (Val(new_value) > Val(dg_table(row_num, TUNNEL_COL))) Then
                                    dg_table(row_num, TUNNEL_COL) = new_value
                                    help_array(row_num, TUNNEL_COL) = new_value
                                End If

                                help_array(row_num, col_num) = new_value
                                Exit Sub
                            End If

                        ' The upper bound is the target in the previous column, so this cell
                        ' cannot exceed it. The Val comparison after the range check restores a
                        ' larger value without a message.
                        Case HEAT_COL    'DAY_CURVE(3)
                            min_value = TempToView(MIN_TEMP, False)
                            max_value = dg_table(row_num, (col_num - 1))

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then '0.5 less from Curve2 (2)
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) > Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If



                            End If

                        ' The lower bound is the target, so this cell cannot fall below it. A
                        ' smaller value fails the range check, and the Val test restores it as
                        ' well.
                        Case TUNNEL_COL    'DAY_CURVE(4)
                            min_value = dg_table(row_num, TARGET_COL)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If

                            End If

                    End Select

                Else

                    ' Auto mode in versions 1 and 2. Heat and low alarm are kept at or below the
                    ' target, tunnel and high alarm at or above it, and the floor heat columns
                    ' only get an absolute range.
                    Select Case col_num
                        Case DAY_COL    'DAY_CURVE(1)
                            min_value = -2
                            max_value = 999
                            If (new_value = 0) Then

                                For j = 0 To (m_intTableTotalColumns - 1)
                                    dg_table(row_num, j) = 0
                                    help_array(row_num, j) = 0
                                Next

                            End If

                        ' The target range starts at MIN_TEMP_NEW here. An accepted target pulls
                        ' heat and low alarm down to it, or pushes tunnel and high alarm up to it,
                        ' whichever are on the wrong side. For example, target 20 with high alarm
                        ' 18 sets the high alarm to 20.
                        Case TARGET_COL    'DAY_CURVE(2)
                            min_value = TempToView(MIN_TEMP_NEW, False)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, HEAT_COL))) Then
                                    dg_table(row_num, HEAT_COL) = new_value
                                    help_array(row_num, HEAT_COL) = new_value
                                End If

                                If (Val(new_value) > Val(dg_table(row_num, TUNNEL_COL))) Then
                                    dg_table(row_num, TUNNEL_COL) = new_value
                                    help_array(row_num, TUNNEL_COL) = new_value
                                End If

                                If (Val(new_value) < Val(dg_table(row_num, LOW_ALARM_COL))) Then
                                    dg_table(row_num, LOW_ALARM_COL) = new_value
                                    help_array(row_num, LOW_ALARM_COL) = new_value
                                End If

                                If (Val(new_value) > Val(dg_table(row_num, HI_ALARM_COL))) Then
                                    dg_table(row_num, HI_ALARM_COL) = new_value
                                    help_array(row_num, HI_ALARM_COL) = new_value
                                End If


                                help_array(row_num, col_num) = new_value
                                Exit Sub
                            End If

                        ' Heat and low alarm share one rule: MIN_TEMP_NEW up to the current target
                        ' in view units.
                        Case HEAT_COL, LOW_ALARM_COL    'DAY_CURVE(3)
                            min_value = TempToView(MIN_TEMP_NEW, False)
                            max_value = dg_table(row_num, TARGET_COL)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then '0.5 less from Curve2 (2)
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) > Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If

                            End If

                        ' Tunnel and high alarm share one rule: from the current target up to
                        ' MAX_TEMP in view units.
                        Case TUNNEL_COL, HI_ALARM_COL    'DAY_CURVE(4)
                            min_value = dg_table(row_num, TARGET_COL)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If

                            End If

                        ' Floor heat columns only set MIN_TEMP..MAX_TEMP and fall through to the
                        ' shared final check.
                        Case (TUN_HI_COL), (TUN_HI_COL + 1)

                            min_value = TempToView(MIN_TEMP, False)
                            max_value = TempToView(MAX_TEMP, False)

                    End Select

                End If

            ' Every other table version. Unlike versions 1 and 2, the lower temperature bound now
            ' also depends on MemoryVersion.
            Case Else
                If (m_objProgramSetup.VentMode = VentMode.Manual) Then 'MODE3

                    Select Case col_num
                        Case DAY_COL    'DAY_CURVE(1)
                            ' The day lower bound is -2 for MemoryVersion 1 through 21, and -7 for
                            ' any other value, including 0. The upper bound is 999, and a 0 clears
                            ' the row as in versions 1 and 2.
                            If (MyBase.MemoryVersion >= 1) AndAlso (MyBase.MemoryVersion <= 21) Then
                                min_value = -2
                            Else
                                min_value = -7
                            End If
                            max_value = 999
                            If (new_value = 0) Then

                                For j = 0 To (m_intTableTotalColumns - 1)
                                    dg_table(row_num, j) = 0
                                    help_array(row_num, j) = 0
                                Next

                            End If

                        ' In manual mode, columns 2, 3 and 4 are low alarm, high alarm and tunnel
                        ' high alarm. The target keeps column 2 at or below it and column 3 at or
                        ' above it.
                        Case TARGET_COL    'DAY_CURVE(2)
                            If (MyBase.MemoryVersion >= 17) Then
                                min_value = TempToView(MIN_TEMP_NEW, False)
                            Else
                                min_value = TempToView(MIN_TEMP, False)
                            End If

                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, HEAT_COL))) Then
                                    dg_table(row_num, HEAT_COL) = new_value
                                    help_array(row_num, HEAT_COL) = new_value
                                End If

                                If (Val(new_value) > Val(dg_table(row_num, TUNNEL_COL))) Then
                                    dg_table(row_num, TUNNEL_COL) = new_value
                                    help_array(row_num, TUNNEL_COL) = new_value
                                    ' Raising the high alarm in column 3 can also push column 4
                                    ' up, keeping column 3 at or below column 4. For example,
                                    ' target 31 with columns 3 and 4 at 28 and 30 sets both to 31.
                                    If (Val(new_value) > Val(dg_table(row_num, (TUNNEL_COL + 1)))) Then
                                        dg_table(row_num, (TUNNEL_COL + 1)) = new_value
                                        help_array(row_num, (TUNNEL_COL + 1)) = new_value
                                    End If
                                End If

                                help_array(row_num, col_num) = new_value
                                Exit Sub
                            End If

                        ' The upper bound is the target in the previous column, and the lower
                        ' bound follows MemoryVersion as for the target.
                        Case HEAT_COL    'DAY_CURVE(3)
                            If (MyBase.MemoryVersion >= 17) Then
                                min_value = TempToView(MIN_TEMP_NEW, False)
                            Else
                                min_value = TempToView(MIN_TEMP, False)
                            End If
                            max_value = dg_table(row_num, (col_num - 1))

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then '0.5 less from Curve2 (2)
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) > Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If



                            End If

                        ' Column 3 must be at least the target. If the accepted value exceeds
                        ' column 4, column 4 is raised to match. For example, with column 4 at 30,
                        ' entering 32 here sets both to 32.
                        Case TUNNEL_COL    'DAY_CURVE(4)
                            min_value = dg_table(row_num, TARGET_COL)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else
                                If (Val(new_value) < Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                ElseIf (Val(new_value) > Val(dg_table(row_num, (TUNNEL_COL + 1)))) Then
                                    dg_table(row_num, col_num) = new_value
                                    help_array(row_num, col_num) = new_value
                                    dg_table(row_num, (TUNNEL_COL + 1)) = new_value
                                    help_array(row_num, (TUNNEL_COL + 1)) = new_value
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If

                            End If

                        ' Column 4 must be at least column 3 and at most MAX_TEMP. A value below
                        ' column 3 is restored.
                        Case (TUNNEL_COL + 1)    'DAY_CURVE(4)
                            min_value = dg_table(row_num, TUNNEL_COL)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else
                                If (Val(new_value) < Val(dg_table(row_num, TUNNEL_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If

                            End If

                    End Select

                Else

                    ' Auto mode in later versions: the same rules as versions 1 and 2 auto, plus
                    ' column 6 (tunnel high alarm), which must stay at or above the high alarm.
                    Select Case col_num
                        Case DAY_COL    'DAY_CURVE(1)
                            If (MyBase.MemoryVersion >= 1) AndAlso (MyBase.MemoryVersion <= 21) Then
                                min_value = -2
                            Else
                                min_value = -7
                            End If
                            max_value = 999
                            If (new_value = 0) Then

                                For j = 0 To (m_intTableTotalColumns - 1)
                                    dg_table(row_num, j) = 0
                                    help_array(row_num, j) = 0
                                Next

                            End If

                        Case TARGET_COL    'DAY_CURVE(2)
                            If (MyBase.MemoryVersion >= 17) Then
                                min_value = TempToView(MIN_TEMP_NEW, False)
                            Else
                                min_value = TempToView(MIN_TEMP, False)
                            End If

                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, HEAT_COL))) Then
                                    dg_table(row_num, HEAT_COL) = new_value
                                    help_array(row_num, HEAT_COL) = new_value
                                End If

                                If (Val(new_value) > Val(dg_table(row_num, TUNNEL_COL))) Then
                                    dg_table(row_num, TUNNEL_COL) = new_value
                                    help_array(row_num, TUNNEL_COL) = new_value
                                End If

                                If (Val(new_value) < Val(dg_table(row_num, LOW_ALARM_COL))) Then
                                    dg_table(row_num, LOW_ALARM_COL) = new_value
                                    help_array(row_num, LOW_ALARM_COL) = new_value
                                End If

                                ' When the target pushes the high alarm up, the tunnel high alarm
                                ' is pushed too, if it would otherwise fall below the new value.
                                If (Val(new_value) > Val(dg_table(row_num, HI_ALARM_COL))) Then
                                    dg_table(row_num, HI_ALARM_COL) = new_value
                                    help_array(row_num, HI_ALARM_COL) = new_value
                                    If (Val(new_value) > Val(dg_table(row_num, TUN_HI_COL))) Then
                                        dg_table(row_num, TUN_HI_COL) = new_value
                                        help_array(row_num, TUN_HI_COL) = new_value
                                    End If
                                End If

                                help_array(row_num, col_num) = new_value
                                Exit Sub
                            End If

                        Case HEAT_COL, LOW_ALARM_COL    'DAY_CURVE(3)
                            If (MyBase.MemoryVersion >= 17) Then
                                min_value = TempToView(MIN_TEMP_NEW, False)
                            Else
                                min_value = TempToView(MIN_TEMP, False)
                            End If
                            max_value = dg_table(row_num, TARGET_COL)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then '0.5 less from Curve2 (2)
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) > Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If

                            End If

                        Case TUNNEL_COL    'DAY_CURVE(4)
                            min_value = dg_table(row_num, TARGET_COL)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If

                            End If

                        ' The high alarm must be at least the target. An accepted value above the
                        ' tunnel high alarm raises column 6 to the same value, through help_array.
                        Case HI_ALARM_COL
                            min_value = dg_table(row_num, TARGET_COL)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, TARGET_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    If (Val(new_value) > Val(dg_table(row_num, TUN_HI_COL))) Then
                                        help_array(row_num, TUN_HI_COL) = new_value
                                        dg_table(row_num, TUN_HI_COL) = help_array(row_num, TUN_HI_COL)
                                    End If
                                    Exit Sub
                                End If

                            End If

                        ' The tunnel high alarm's lower bound is the current high alarm in column
                        ' 5, so it can never be set below it.
                        Case TUN_HI_COL
                            min_value = dg_table(row_num, HI_ALARM_COL)
                            max_value = TempToView(MAX_TEMP, False)

                            If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
                                Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                                Exit Sub
                            Else

                                If (Val(new_value) < Val(dg_table(row_num, HI_ALARM_COL))) Then
                                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                                    Exit Sub
                                Else
                                    help_array(row_num, col_num) = new_value
                                    Exit Sub
                                End If

                            End If

                        ' Floor heat columns 7 and 8 fall through to the shared check, with a
                        ' range from TempToView(0.5) to TempToView(MAX_TEMP).
                        Case (TUN_HI_COL + 1), (TUN_HI_COL + 2)

                            min_value = TempToView(0.5, False)
                            max_value = TempToView(MAX_TEMP, False)

                    End Select

                End If

        End Select


        ' The shared final check for the cases that did not exit: day, floor heat, and any column
        ' no case matched.
        If (Utilities.CheckMinMaxValue(new_value, min_value, max_value) = False) Then
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_value
        End If

    End Sub

    ''' <summary>
    ''' Builds a chart from a copy of the grid's DataTable, then keeps dg_table in my_dt and hooks
    ''' MouseUp. Edits made by dragging points then go back into the grid through ChangeChartValues.
    ''' Returns True on every path.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        m_objChart = Nothing
        Dim myDataTable As New DataTable
        Dim MaxSeriesXaxis As Int32 = 0

        ' Get data from Grid Class
        myDataTable = dg_table.GetDataTable.Copy

        ' Counts the leading rows whose day (column 0) strictly increases. For example, days 1, 3,
        ' 7, 0, 0 give 3: row 3 holds 0, which is not greater than 7, so the loop stops. An empty
        ' table gives 0.
        For i As Int32 = 0 To myDataTable.Rows.Count - 1

            If (i = 0) Then
                MaxSeriesXaxis += 1
            Else
                If (Val(myDataTable.Rows(i)(0)) > Val(myDataTable.Rows(i - 1)(0))) Then
                    MaxSeriesXaxis += 1
                Else
                    Exit For
                End If
            End If

        Next


        ' The copied table and the counted number of points are handed to the chart.
        m_objChart = New ZalviNo.Chart(myDataTable, form_title, MaxSeriesXaxis, file_path, Me.TableCaption, 2, 0)
        m_objChart.Language = Me.LangCollection
        m_objChart.AllowUpdateChart = True
        ' The top of the Y axis is MAX_TEMP in view units, the same upper limit ValueValidation
        ' enforces.
        m_objChart.MaxYAxis = TempToView(MAX_TEMP, False)
        m_objChart.InitializeChart()

        ' Each series is formatted as "0.0". ChangeChartValues builds its comparison text from
        ' this format, so it matches the one-decimal text the grid uses.
        For i As Int32 = 0 To (m_objChart.NumberOfSeries - 1)
            m_objChart.SeriesFormat(i) = "0.0"
        Next


        'Optional: UserControl sends the DataTable here, and everthing we do change automatically in the UC's Grid
        my_dt = dg_table

        ' Add a handler 
        AddHandler CType(m_objChart.ActiveChart, System.Windows.Forms.Control).MouseUp, AddressOf ChangeChartValues

        'This Creates the chart inside the Form that showed in the calling class
        m_objChart.ShowChart()


        Return True
    End Function

    ''' <summary>
    ''' After a drag, finds the point values that differ from their grid cells, writes them in and
    ''' validates them. It then reloads every point from the grid, so rejected or cascaded values
    ''' show on the chart. Series s belongs to grid column s + 1, because column 0 holds the day,
    ''' and point i belongs to row i.
    ''' </summary>
    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Get a reference to the chart.
        Dim chart As Dundas.Charting.WinControl.Chart = CType(sender, Dundas.Charting.WinControl.Chart)

        ' Set once any cell was changed. It ends the outer scan and decides whether to redraw.
        Dim oneValueChecked As Boolean = False
        ' Loop through the enabled series and their points until a point
        ' whose value differs from the DataGrid's cell is found,
        ' then update the DataGrid's cell and validate it.
        '
        For seriesIndex As Integer = 0 To chart.Series.Count - 1

            ' Only enabled series are compared with the grid. Hidden series cannot change a cell.
            If (chart.Series(seriesIndex).Enabled = True) Then

                Dim dataPoints As Dundas.Charting.WinControl.DataPointCollection = chart.Series(seriesIndex).Points
                For i As Integer = 0 To dataPoints.Count - 1

                    Dim point As Dundas.Charting.WinControl.DataPoint = dataPoints(i)
                    Dim YPoints As Double() = point.YValues

                    ' The point value is compared as formatted text. For example, a point dragged
                    ' to 25.04 becomes "25.0", so a cell already reading "25.0" is left alone.
                    If (my_dt(i, seriesIndex + 1) <> String.Format("{0:" & m_objChart.SeriesFormat(seriesIndex) & "}", YPoints(0))) Then
                        my_dt(i, seriesIndex + 1) = String.Format("{0:" & m_objChart.SeriesFormat(seriesIndex) & "}", YPoints(0))

                        ' Validation may restore the old value, or push neighbouring columns such
                        ' as heat or alarms. The grid can therefore differ from the chart until
                        ' the reload below.
                        ValueValidation(i, (seriesIndex + 1), my_dt)
                        oneValueChecked = True
                    End If


                Next

            End If

            ' The scan stops after the first series containing a change. Every changed point of
            ' that series is handled, but later series are not compared on this mouse-up.
            If (oneValueChecked = True) Then Exit For

        Next


        ' Every point of every series, enabled or not, is reloaded from the grid. This undoes
        ' rejected drags and shows values pushed by validation.
        For seriesIndex As Integer = 0 To chart.Series.Count - 1

            For i As Integer = 0 To chart.Series(seriesIndex).Points.Count - 1

                Dim point As Dundas.Charting.WinControl.DataPoint = chart.Series(seriesIndex).Points(i)
                point.YValues(0) = my_dt(i, seriesIndex + 1)

            Next

        Next


        ' Redraws only when a cell was written.
        If (oneValueChecked = True) Then chart.Invalidate()


    End Sub

#End Region

End Class

#End Region
