' Keeps a small byte table of hardware card positions, moved through the inherited conversion
' buffer, and combines it with several related status objects to build a hardware checklist grid.
' InitializeTable must run first. It picks out the related AlarmStatus, DigitalCard, PressureTest,
' AlarmCards, RelayCards and SwitchCards objects by runtime type name, and for table version 2 it
' widens the byte table from 5 to 7 entries. CopyData then moves each entry between the buffer and
' the table. ConvertDataFromStructureToDataTable fills a 10-row layout for versions 1 and 9 or an
' 11-row layout otherwise, and PrepareGridForDisplay sets headers, alignment and checkbox cells.
Imports DalnoMex
Imports SolnoLio

Public Class InputChannel
    Inherits cPlatinumTable

    ' Parameters for selecting card in /PRD
    '	                                        V1      V2      Max_Value
    ' analog_input_1_card_position           int          0 - 11
    ' analog_input_2_card_position           int  net    0 - 11  net     0 - 11
    ' digital_input_card_position            int          0 - 11
    ' analog_output_card_position            int          0 - 11
    ' scale_card_position                    int          0 - 11
    ''''''''''''''''''''''''''''''
    ' transducer_port_number                 int          0 - 11
    ' relay_card_number                     int          0 - 11
    ' resolver_card_number                   int          0 - 11
    ''''''''''''''''''''''''''''''''
    Dim ARRAY_SIZE As Short = 5
    ''' <summary>
    ''' One byte per card position. The properties below read the fixed indices 0 to 4, so the array
    ''' must keep at least five entries; its length follows ARRAY_SIZE, which InitializeTable raises
    ''' to 7 for version 2.
    ''' </summary>
    Private input_channel(ARRAY_SIZE - 1) As Byte

    ''' <summary>
    ''' Index 0; the raw byte becomes the enum value unchanged.
    ''' </summary>
    Public ReadOnly Property analog_input_1_card_position As modConsts.CARD_POSITION_IN_SLOT
        Get
            analog_input_1_card_position = input_channel(0)
        End Get
    End Property

    Public ReadOnly Property analog_input_2_card_position As modConsts.CARD_POSITION_IN_SLOT
        Get
            ' Only a version 2 table carries a second analog input; every other version reports
            ' Card_Not_Exist, whatever index 1 holds.
            If (Table_Version = 2) Then
                analog_input_2_card_position = input_channel(1)
            Else
                analog_input_2_card_position = modConsts.CARD_POSITION_IN_SLOT.Card_Not_Exist
            End If
        End Get
    End Property

    Public ReadOnly Property analog_output_card_position As modConsts.CARD_POSITION_IN_SLOT
        Get
            ' Index 3 comes after the digital input at index 2, so the index order differs from
            ' the order of these properties.
            analog_output_card_position = input_channel(3)
        End Get
    End Property

    Public ReadOnly Property digital_input_card_position As modConsts.CARD_POSITION_IN_SLOT
        Get
            digital_input_card_position = input_channel(2)
        End Get
    End Property

    Public ReadOnly Property scale_card_position As modConsts.CARD_POSITION_IN_SLOT
        Get
            scale_card_position = input_channel(4)
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''
    Private _AlarmStatus As AlarmStatus
    ''' <summary>
    ''' These references, together with _AlarmStatus above, are filled only by InitializeTable, and
    ''' only from related objects whose type name matches exactly; both grid update methods read all
    ''' six.
    ''' </summary>
    Private _DigitalCard As DigitalCard
    Private _PressureTest As PressureTest
    Private _AlarmCards As AlarmCards
    Private _RelayCards As RelayCards
    Private _SwitchCards As SwitchCards


    ''' <summary>
    ''' Sets the table command ID to 20 and turns on column headers, whose text
    ''' PrepareGridForDisplay supplies.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 20
        _ShowColumnsHeader = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        Dim i As Integer
        ' Runs the base setup before the loop below reads _RelatedObjects.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i = 0 To _RelatedObjects.Count - 1
            ' Matching uses the exact short type name, so an object of a derived type has a
            ' different name and is ignored; if two objects share a name, the later one in the
            ' list wins.
            Select Case _RelatedObjects(i).GetType().Name()
                Case "AlarmStatus"
                    _AlarmStatus = _RelatedObjects(i)
                Case "DigitalCard"
                    _DigitalCard = _RelatedObjects(i)
                Case "PressureTest"
                    _PressureTest = _RelatedObjects(i)
                Case "AlarmCards"
                    _AlarmCards = _RelatedObjects(i)
                Case "RelayCards"
                    _RelayCards = _RelatedObjects(i)
                Case "SwitchCards"
                    _SwitchCards = _RelatedObjects(i)
            End Select
        Next i
        ' ReDim without Preserve gives a fresh zeroed 7-byte array and drops any earlier content;
        ' a CopyData call after this moves 7 elements instead of 5.
        If (Table_Version = 2) Then
            ARRAY_SIZE = 7
            ReDim input_channel(ARRAY_SIZE - 1)
        End If
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        'Input channel Initialization validation the User should restart the programm 

        For index As Integer = 0 To ARRAY_SIZE - 1
            ' ARRAY_SIZE, not the array length, bounds this loop, so the two must stay in step;
            ' index + 1 is passed as the position, so entry 0 goes with position 1.
            DalnoMex.Utilities.ElementConverter(conv_buf, input_channel(index), data_direction, index + 1)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' columns headers update

        For i As Integer = 0 To m_intTableTotalColumns - 1
            ' Header keys are the base name with the column number appended, from
            ' PP_HardwareChecklistTableHeader0 to PP_HardwareChecklistTableHeader2 for the three
            ' columns set in SetRowsAndColsNum.
            dg_display.TheDataGrid.Columns(i).HeaderText = Language.Item("PP_HardwareChecklistTableHeader" & i)
        Next i

        dg_display.TheDataGrid.ReadOnly = True

        ' Column 0 holds the row labels, aligned left; columns 1 and 2 hold the numbers.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter

        ' The loop covers rows 0-5, the status rows of column 1.
        For i As Integer = 0 To 5
            dg_display.CellPresentation(i, 1) = New DataGridViewCheckBoxCell()
        Next
        Return (True)
    End Function
    ' Initial 
    Public Overrides Sub SetRowsAndColsNum()
        ' Ten rows match the ten labelled rows of UpdateDataGridVer1; version 2 adds the eleventh
        ' row labelled in UpdateDataGridVer2. The three columns are label, status or count, and a
        ' value column filled for rows 6 to 9.
        m_intTableTotalRows = 10
        If (Table_Version = 2) Then
            m_intTableTotalRows = 11

        End If
        m_intTableTotalColumns = 3

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' Version 9 shares the version 1 layout; every other version, not only 2, goes to the
        ' version 2 layout.
        If (Table_Version = 1 Or Table_Version = 9) Then
            UpdateDataGridVer1(dg_table)
        Else
            UpdateDataGridVer2(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        ' One 16-slot byte array per card type and result column, indexed by slot number minus
        ' one. All start at zero, so a slot that meets no branch counts nothing.
        Dim temp_result(15), i_result(15), t_result1(15), i_result1(15), current_result(15), current_result1(15), cur_result2(15), t_result2(15) As Byte
        ' These four have no type, so they are Object and the sums below use late binding; the
        ' four on the next line are Integer.
        Dim totalResultCurrentvant, totalResultCurrentCooling, i_result2, totalResultCurrentHeating
        Dim totalresult3, totalresult4, totalresult5, totalresult6 As Integer

        ' Column 0 gets the translated row labels; the row numbers fixed here are the ones every
        ' status write below uses.
        dg_table.AddData((Language("PP_AnalogInput")), 0, 0)
        dg_table.AddData((Language("PP_DigitalInput")), 1, 0)
        dg_table.AddData((Language("PP_AnalogOutput")), 2, 0)
        dg_table.AddData((Language("PP_Scales")), 3, 0)
        dg_table.AddData((Language("PP_StaticPressure")), 4, 0)
        dg_table.AddData((Language("PP_Alarm")), 5, 0)
        dg_table.AddData((Language("PP_NC_EmergencyCard")), 6, 0)
        dg_table.AddData((Language("PP_NO_SwitchCard")), 7, 0)
        dg_table.AddData((Language("PP_NC_SwitchCard")), 8, 0)
        dg_table.AddData((Language("PP_VentBoard_CurtainCard")), 9, 0)

        ' Rows 0 to 4 of column 1 start at 0, the value kept for a row whose card the loop below
        ' does not find.
        dg_table.AddData(0, 0, 1)
        dg_table.AddData(0, 1, 1)
        dg_table.AddData(0, 2, 1)
        dg_table.AddData(0, 3, 1)
        dg_table.AddData(0, 4, 1)

        ' Only entries 1 to 4 are scanned. A value of 3, 4 or 5 chooses the row (analog input,
        ' analog output, scales), and the status is 0 when the matching alarm entry is 1,
        ' otherwise 1. For example, an entry of 4 with _AlarmStatus(60) = 0 puts 1 in row 2.
        For i = 1 To 4
            Select Case (input_channel(i))
                Case 3
                    If (_AlarmStatus(59) = 1) Then
                        dg_table.AddData(0, 0, 1)
                    Else
                        dg_table.AddData(1, 0, 1)
                    End If
                Case 4
                    If (_AlarmStatus(60) = 1) Then
                        dg_table.AddData(0, 2, 1)
                    Else
                        dg_table.AddData(1, 2, 1)
                    End If
                Case 5
                    If (_AlarmStatus(61) = 1) Then
                        dg_table.AddData(0, 3, 1)
                    Else
                        dg_table.AddData(1, 3, 1)
                    End If
            End Select
            ' Version 9 also treats the value 6 as an analog output and reads the same alarm entry
            ' 60.
            If (Table_Version = 9 And input_channel(i) = 6) Then
                If (_AlarmStatus(60) = 1) Then
                    dg_table.AddData(0, 2, 1)
                Else
                    dg_table.AddData(1, 2, 1)
                End If
            End If
        Next i
        ' The two digital card flags choose the alarm entries. Only the first flag uses entry 57
        ' and only the second uses 58. When both are set, 57 and 58 must both be 1, or else 2 is
        ' reported; with no flag set, 0 is reported. Example: both flags, 57 = 1 and 58 = 0 gives
        ' 2.
        If (_DigitalCard(0) = 1 And _DigitalCard(1) = 0) Then
            If _AlarmStatus(57) = 1 Then
                dg_table.AddData(0, 1, 1)
            Else
                dg_table.AddData(1, 1, 1)
            End If
        ElseIf (_DigitalCard(0) = 0 And _DigitalCard(1) = 1) Then
            If _AlarmStatus(58) = 1 Then
                dg_table.AddData(0, 1, 1)
            Else
                dg_table.AddData(1, 1, 1)
            End If
        ElseIf (_DigitalCard(0) = 1 And _DigitalCard(1) = 1) Then
            If _AlarmStatus(57) = 1 And _AlarmStatus(58) = 1 Then
                dg_table.AddData(0, 1, 1)
            Else
                dg_table.AddData(2, 1, 1)
            End If
        Else
            dg_table.AddData(0, 1, 1)
        End If

        ' A pressure reading above 75 marks row 4 with 1; a reading of exactly 75 or below gives
        ' 0.
        If (_PressureTest.Pressure > 75) Then
            dg_table.AddData(1, 4, 1)
        Else
            dg_table.AddData(0, 4, 1)
        End If
        ' Row 5 takes the alarm card value as it is, with no mapping.
        dg_table.AddData(_AlarmCards.AlarmCard, 5, 1)

        totalResultCurrentvant = 0
        totalResultCurrentCooling = 0
        i_result2 = 0
        i_result2 = 0
        totalresult3 = 0
        totalresult4 = 0
        totalresult5 = 0
        totalresult6 = 0

        ' Slot i maps to array entry i - 1 and reads alarm entries 40 + i (41 to 56) and 55 + i
        ' (56 to 71). A slot whose type matches none of the four cases is skipped.
        For i = 1 To 16
            Select Case _SwitchCards(i)
                ' current_result1 becomes 1 whenever alarm entry 40 + i is 0, whatever the relay
                ' value. current_result becomes 1 only when, in addition, the relay value is 1 and
                ' entry 55 + i is neither 1 nor 2. An alarm entry of 1 leaves both at 0.
                Case RelayCardType.NC_EmergencyCard '1
                    If _AlarmStatus(40 + i) = 1 And _RelayCards(i) = 1 Then
                        current_result(i - 1) = 0
                        current_result1(i - 1) = 0
                    ElseIf _AlarmStatus(40 + i) = 0 And _RelayCards(i) = 1 Then
                        If (_AlarmStatus(55 + i) = 1 Or _AlarmStatus(55 + i) = 2) Then
                            current_result(i - 1) = 0
                        Else
                            current_result(i - 1) = 1
                        End If
                        current_result1(i - 1) = 1
                    ElseIf _AlarmStatus(40 + i) = 0 Then
                        current_result1(i - 1) = 1
                    End If
                ' Same rules as the emergency card: t_result2 counts slots whose alarm entry 40 +
                ' i is 0, and t_result1 those that also have relay 1 and an entry 55 + i other
                ' than 1 or 2.
                Case RelayCardType.NO_SwitchCard '2
                    If _AlarmStatus(40 + i) = 1 And _RelayCards(i) = 1 Then
                        t_result1(i - 1) = 0
                        t_result2(i - 1) = 0
                    ElseIf _AlarmStatus(40 + i) = 0 And _RelayCards(i) = 1 Then
                        If (_AlarmStatus(55 + i) = 1 Or _AlarmStatus(55 + i) = 2) Then
                            t_result1(i - 1) = 0
                        Else
                            t_result1(i - 1) = 1
                        End If
                        t_result2(i - 1) = 1
                    ElseIf _AlarmStatus(40 + i) = 0 Then
                        t_result2(i - 1) = 1
                    End If
                ' Unlike the other three types, this case ignores entry 55 + i: temp_result is 1
                ' whenever entry 40 + i is 0 and the relay value is 1.
                Case RelayCardType.NC_SwitchCard '3
                    If _AlarmStatus(40 + i) = 1 And _RelayCards(i) = 1 Then
                        temp_result(i - 1) = 0
                        cur_result2(i - 1) = 0
                    ElseIf _AlarmStatus(40 + i) = 0 And _RelayCards(i) = 1 Then
                        temp_result(i - 1) = 1
                        cur_result2(i - 1) = 1
                    ElseIf _AlarmStatus(40 + i) = 0 Then
                        cur_result2(i - 1) = 1
                    End If
                ' Here i_result is the count array and i_result1 the stricter one, so in row 9 the
                ' name without a suffix goes to column 1.
                Case RelayCardType.VentCurtainCard '4
                    If _AlarmStatus(40 + i) = 1 And _RelayCards(i) = 1 Then
                        i_result(i - 1) = 0
                        i_result1(i - 1) = 0
                    ElseIf _AlarmStatus(40 + i) = 0 And _RelayCards(i) = 1 Then
                        If (_AlarmStatus(55 + i) = 1 Or _AlarmStatus(55 + i) = 2) Then
                            i_result1(i - 1) = 0

                        Else
                            i_result1(i - 1) = 1

                        End If
                        i_result(i - 1) = 1
                    ElseIf _AlarmStatus(40 + i) = 0 Then
                        i_result(i - 1) = 1
                    End If
            End Select
        Next i

        ' Each array is summed into its own total, giving how many slots met each rule, at most 16
        ' per total.
        For i = 0 To 15
            totalResultCurrentvant = totalResultCurrentvant + current_result1(i)
            totalResultCurrentCooling = totalResultCurrentCooling + current_result(i)
            i_result2 = i_result2 + t_result2(i)
            totalResultCurrentHeating = totalResultCurrentHeating + t_result1(i)
            totalresult3 = totalresult3 + cur_result2(i)
            totalresult4 = totalresult4 + temp_result(i)
            totalresult5 = totalresult5 + i_result(i)
            totalresult6 = totalresult6 + i_result1(i)
        Next i

        ' Column 1 of rows 6 to 9 shows, for each card type, how many slots have alarm entry 40 +
        ' i at 0.
        dg_table.AddData(totalResultCurrentvant, 6, 1)
        dg_table.AddData(i_result2, 7, 1)
        dg_table.AddData(totalresult3, 8, 1)
        dg_table.AddData(totalresult5, 9, 1)

        ' Column 2 shows five times the stricter count. For example, three emergency card slots
        ' with alarm entry 40 + i at 0, relay 1 and entry 55 + i at 0 give 3 in row 6 column 1 and
        ' 15 in column 2.
        dg_table.AddData(totalResultCurrentCooling * 5, 6, 2)
        dg_table.AddData(totalResultCurrentHeating * 5, 7, 2)
        dg_table.AddData(totalresult4 * 5, 8, 2)
        dg_table.AddData(totalresult6 * 5, 9, 2)

    End Sub
    ''' <summary>
    ''' Builds the same grid as UpdateDataGridVer1, plus a labelled row 10. The totals are typed
    ''' Integer, and the value 6 always counts as an analog output.
    ''' </summary>
    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)

        ' The scalar totals reuse the names of the version 1 arrays; here the arrays carry an _a
        ' suffix instead.
        Dim ii, i, t_result1, current_result, current_result1, cur_result2, t_result2, i_result2, total_temp_result As Integer
        'data structure to convert to data grid.
        Dim temp_result(15), i_result(15), t_result1_a(15), i_result1(15), current_result_a(15), current_result1_a(15), cur_result2_a(15), t_result2_a(15) As Byte

        dg_table.AddData((Language("PP_AnalogInput")), 0, 0)
        dg_table.AddData((Language("PP_DigitalInput")), 1, 0)
        dg_table.AddData((Language("PP_AnalogOutput")), 2, 0)
        dg_table.AddData((Language("PP_Scales")), 3, 0)
        dg_table.AddData((Language("PP_StaticPressure")), 4, 0)
        dg_table.AddData((Language("PP_Alarm")), 5, 0)
        dg_table.AddData((Language("PP_NC_EmergencyCard")), 6, 0)
        dg_table.AddData((Language("PP_NO_SwitchCard")), 7, 0)
        dg_table.AddData((Language("PP_NC_SwitchCard")), 8, 0)
        dg_table.AddData((Language("PP_VentBoard_CurtainCard")), 9, 0)
        ' Row 10 exists only in this layout and matches the eleventh row that SetRowsAndColsNum
        ' adds for version 2; only its label is written here.
        dg_table.AddData((Language("PP_CurrentSenseCard")), 10, 0)
        dg_table.AddData(0, 0, 1)
        dg_table.AddData(0, 1, 1)
        dg_table.AddData(0, 2, 1)
        dg_table.AddData(0, 3, 1)
        dg_table.AddData(0, 4, 1)

        ' Same scan of entries 1 to 4 as version 1, except that 6 shares the analog output branch
        ' for every version that reaches this method.
        For i = 1 To 4
            Select Case (input_channel(i))
                Case 3
                    If (_AlarmStatus(59) = 1) Then
                        dg_table.AddData(0, 0, 1)
                    Else
                        dg_table.AddData(1, 0, 1)
                    End If
                Case 4, 6
                    If (_AlarmStatus(60) = 1) Then
                        dg_table.AddData(0, 2, 1)
                    Else
                        dg_table.AddData(1, 2, 1)
                    End If
                Case 5
                    If (_AlarmStatus(61) = 1) Then
                        dg_table.AddData(0, 3, 1)
                    Else
                        dg_table.AddData(1, 3, 1)
                    End If
            End Select
        Next i
        ' Digital input status follows the same flag and alarm rules as version 1, with the same
        ' 0, 1 or 2 outcome.
        If (_DigitalCard(0) = 1 And _DigitalCard(1) = 0) Then
            If _AlarmStatus(57) = 1 Then
                dg_table.AddData(0, 1, 1)
            Else
                dg_table.AddData(1, 1, 1)
            End If
        ElseIf (_DigitalCard(0) = 0 And _DigitalCard(1) = 1) Then
            If _AlarmStatus(58) = 1 Then
                dg_table.AddData(0, 1, 1)
            Else
                dg_table.AddData(1, 1, 1)
            End If
        ElseIf (_DigitalCard(0) = 1 And _DigitalCard(1) = 1) Then
            If _AlarmStatus(57) = 1 And _AlarmStatus(58) = 1 Then
                dg_table.AddData(0, 1, 1)
            Else
                dg_table.AddData(2, 1, 1)
            End If
        Else
            dg_table.AddData(0, 1, 1)
        End If

        If (_PressureTest.Pressure > 75) Then
            dg_table.AddData(1, 4, 1)
        Else
            dg_table.AddData(0, 4, 1)
        End If
        dg_table.AddData(_AlarmCards.AlarmCard, 5, 1)

        current_result1 = 0
        current_result = 0
        t_result1 = 0
        cur_result2 = 0
        i_result2 = 0
        ii = 0
        t_result2 = 0
        total_temp_result = 0
        ' The per-slot rules match UpdateDataGridVer1 case for case; only the array names differ.
        For i = 1 To 16
            Select Case _SwitchCards(i)
                Case RelayCardType.NC_EmergencyCard '1
                    If _AlarmStatus(40 + i) = 1 And _RelayCards(i) = 1 Then
                        current_result_a(i - 1) = 0
                        current_result1_a(i - 1) = 0
                    ElseIf _AlarmStatus(40 + i) = 0 And _RelayCards(i) = 1 Then
                        If (_AlarmStatus(55 + i) = 1 Or _AlarmStatus(55 + i) = 2) Then
                            current_result_a(i - 1) = 0
                        Else
                            current_result_a(i - 1) = 1
                        End If
                        current_result1_a(i - 1) = 1
                    ElseIf _AlarmStatus(40 + i) = 0 Then
                        current_result1_a(i - 1) = 1
                    End If
                Case RelayCardType.NO_SwitchCard '2
                    If _AlarmStatus(40 + i) = 1 And _RelayCards(i) = 1 Then
                        t_result1_a(i - 1) = 0
                        t_result2_a(i - 1) = 0
                    ElseIf _AlarmStatus(40 + i) = 0 And _RelayCards(i) = 1 Then
                        If (_AlarmStatus(55 + i) = 1 Or _AlarmStatus(55 + i) = 2) Then
                            t_result1_a(i - 1) = 0
                        Else
                            t_result1_a(i - 1) = 1
                        End If
                        t_result2_a(i - 1) = 1
                    ElseIf _AlarmStatus(40 + i) = 0 Then
                        t_result2_a(i - 1) = 1
                    End If
                Case RelayCardType.NC_SwitchCard '3
                    If _AlarmStatus(40 + i) = 1 And _RelayCards(i) = 1 Then
                        temp_result(i - 1) = 0
                        cur_result2_a(i - 1) = 0
                    ElseIf _AlarmStatus(40 + i) = 0 And _RelayCards(i) = 1 Then
                        temp_result(i - 1) = 1
                        cur_result2_a(i - 1) = 1
                    ElseIf _AlarmStatus(40 + i) = 0 Then
                        cur_result2_a(i - 1) = 1
                    End If
                Case RelayCardType.VentCurtainCard '4
                    If _AlarmStatus(40 + i) = 1 And _RelayCards(i) = 1 Then
                        i_result(i - 1) = 0
                        i_result1(i - 1) = 0
                    ElseIf _AlarmStatus(40 + i) = 0 And _RelayCards(i) = 1 Then
                        If (_AlarmStatus(55 + i) = 1 Or _AlarmStatus(55 + i) = 2) Then
                            i_result1(i - 1) = 0

                        Else
                            i_result1(i - 1) = 1

                        End If
                        i_result(i - 1) = 1
                    ElseIf _AlarmStatus(40 + i) = 0 Then
                        i_result(i - 1) = 1
                    End If
            End Select
        Next i
        ' The totals are Integer here, so each sum is a plain count from 0 to 16.
        For i = 0 To 15
            current_result1 = current_result1 + current_result1_a(i)
            current_result = current_result + current_result_a(i)
            t_result2 = t_result2 + t_result2_a(i)
            t_result1 = t_result1 + t_result1_a(i)
            cur_result2 = cur_result2 + cur_result2_a(i)
            total_temp_result = total_temp_result + temp_result(i)
            ii = ii + i_result(i)
            i_result2 = i_result2 + i_result1(i)
        Next i

        ' Same placement as version 1: the counts go to column 1 of rows 6 to 9.
        dg_table.AddData(current_result1, 6, 1)
        dg_table.AddData(t_result2, 7, 1)
        dg_table.AddData(cur_result2, 8, 1)
        dg_table.AddData(ii, 9, 1)

        ' Five times each stricter count goes to column 2, as in version 1.
        dg_table.AddData(current_result * 5, 6, 2)
        dg_table.AddData(t_result1 * 5, 7, 2)
        dg_table.AddData(total_temp_result * 5, 8, 2)
        dg_table.AddData(i_result2 * 5, 9, 2)

    End Sub

End Class
