' Defines settings record structures and two read-only display tables built on the base table
' classes. HardwareCheckList lists installed cards from the configurator. InitializeTable caches
' the localized status texts and the relay channel count, SetRowsAndColsNum sizes the grid,
' ConvertDataFromStructureToDataTable fills it row by row, and PrepareGridForDisplay sets headers
' and places check-box cells at row positions shifted by the variable card rows. EmergencyStatus
' keeps a backup-status record that CopyData moves through conv_buf at fixed byte positions. It
' then writes temperatures, battery states, P_Set and cycle times into a seven-row grid, with a
' layout chosen by whether card location data was supplied.
Imports System.Windows.Forms
Imports DalnoMex

#Region " New Structures And Classes "


Public Structure Sys_Foggers_Struct
    Dim FoggMinLevel As Byte
    Dim FoggMaxLevel As Byte
    Dim Foog_Temp_Hyst As Single
    Dim Foog_Hum_Hyst As Single
End Structure

Public Structure Sys_EmergencySet_Struct
    Dim Fans_Delay As Byte
    Dim Dummy As Byte
    Dim MV_Day_1_On As Int16
    Dim MV_Day_1_Off As Int16
    Dim MV_Day_50_On As Int16
    Dim MV_Day_50_Off As Int16
    Dim Backup_Low_Diff As Single
    Dim Back_High_Diff As Single
End Structure

Public Structure Sys_FeedersAndDrinkers_Struct
    Dim feed_of_line As Byte
    Dim feeder_time As Byte
    Dim drinker_time As Byte 'drinker time On
    Dim feed_line_time As Byte
    Dim adjust_time As Int16
End Structure

#End Region


#Region " Old Deleted Structures "

#Region " Moved to cPlatinumProTable "

Structure CoolPad_Struct
    Dim Day As Int16
    Dim start As Int16
    Dim P_End As Int16
    Dim To_Hum As Int16
    Dim P_On As Int16 'pulse on
    Dim Off As Int16 'pulse off 
    Dim From_Temp As Single
End Structure

Structure Attic_Struct
    Dim LowTarget As Single
    Dim HighTarget As Single
End Structure

Structure ExtraSystems_Struct
    Dim Start_Time As Int16
    Dim End_time As Int16
    Dim From_Hum As Int16
    Dim To_Hum As Int16
    Dim On_Sec As Int16
    Dim Off_Sec As Int16
    Dim From_Temp As Single
    Dim To_Temp As Single
End Structure

Structure Serial_Struct
    Dim Baud_Rate As Byte
    Dim Identity As Byte
End Structure

Structure FeederAndDrinkers_Struct
    Dim day As Int16
    Dim feeder As Byte
    Dim dummy As Byte
    Dim drinker As Int16
    Dim feed_line As Int16
End Structure

Structure MinMaxLevelDay_Struct
    Dim Day As Int16
    Dim cold_min As Byte
    Dim min As Byte
    Dim max As Byte
    Dim dummy As Byte
End Structure

Structure MinMaxLevelByTime_Struct
    Dim min As Byte
    Dim max As Byte
    Dim From As Int16
End Structure

Structure MinimumVentTimer_Struct
    Dim Day As Int16
    Dim Onn As Int16
    Dim Off As Int16
    Dim curtains_min As Byte
    Dim curtains_max As Byte
End Structure

#End Region

#End Region

#Region " Data Tables "
''' <summary>
''' Read-only checklist grid with three columns: a card name, an existence text or card count, and a
''' channel total for the card group rows.
''' </summary>
Public Class HardwareCheckList
    Inherits cPlatinumProIOBaseTable


    ''' <summary>
    ''' Row positions of the layout when each of the first six card kinds takes exactly one row:
    ''' rows 0 to 5 are those kinds and 6 to 12 the fixed group rows; PrepareGridForDisplay shifts
    ''' the group positions by the extra loop rows.
    ''' </summary>
    Const ANALOG_INPUT1_ROW_INDEX As Byte = 0
    Const DIGITAL_INPUT_ROW_INDEX As Byte = 1
    Const ANALOG_OUTPUT_ROW_INDEX As Byte = 2
    Const SCALES_ROW_INDEX As Byte = 3
    Const STATIC_PRESSURE_ROW_INDEX As Byte = 4
    Const ALARM_ROW_INDEX As Byte = 5
    Const NC_EMERGENCY_CARD_ROW_INDEX As Byte = 6
    Const NO_SWITCH_CARD_ROW_INDEX As Byte = 7
    Const NC_SWITCH_CARD_ROW_INDEX As Byte = 8
    Const VENT_BOARD_CURTAIN_CARD_ROW_INDEX As Byte = 9
    Const CURRENT_SENSE_CARD_ROW_INDEX As Byte = 10
    Const JALBERA_DRIVE_ROW_INDEX As Byte = 11
    Const JALBERA_RLED_ROW_INDEX As Byte = 12


    ''' <summary>
    ''' Localized texts for an existing or missing card, Nothing until InitializeTable loads them,
    ''' so CradExistString relies on that call having run first.
    ''' </summary>
    Dim CARD_EXIST_STRING As String
    Dim CARD_NOT_EXIST_STRING As String

    ''' <summary>
    ''' Channels on one relay card, set in InitializeTable; each relay group's column 2 total is its
    ''' card count times this.
    ''' </summary>
    Dim m_intNumberOfSwitchesInRelayCard As Short

    Dim m_intNumberOfChannelInRled As Short

    ''' <summary>
    ''' True for the listed PRO controller types; only the scales rows at memory version 23 or later
    ''' read it.
    ''' </summary>
    Dim PRO_Controllers As Boolean

    ''' <summary>
    ''' Subtype of the scales card being labelled; as a field it still holds the last card's subtype
    ''' after the loop ends.
    ''' </summary>
    Dim SubType As Byte

    Sub New()
        m_intTableCommandID = 99
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Status texts and channel counts are read once here and reused for every row the table
        ' writes.
        CARD_NOT_EXIST_STRING = Language.Item("CARD_STATUS_NOT_EXIST")
        CARD_EXIST_STRING = Language.Item("CARD_STATUS_EXIST")
        m_intNumberOfSwitchesInRelayCard = m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.DIGITAL_OUTPUT_CONTROL_BOARD)
        m_intNumberOfChannelInRled = m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.RLED)
        ' Any controller type not listed falls to Case Else and gets the plain index-numbered
        ' scales labels.
        Select Case m_enumPlatinumType
            Case ControllerType.Pro_Farm, ControllerType.Sera_PRO, ControllerType.MINI_PRO, ControllerType.Nano_PRO, ControllerType.Super_PRO, ControllerType.PRO_Farm_320, ControllerType.PROClassic
                PRO_Controllers = True
            Case Else
                PRO_Controllers = False
        End Select
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        ' Header keys are numbered by column, PP_HardwareChecklistTableHeader0 upward, using the
        ' column count from SetRowsAndColsNum, so that call must have run first.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_HardwareChecklistTableHeader" & i)
        Next
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.CellPresentation(1, 1) = Nothing
        ' The row constants above hold for one row a card kind; the rows the card loops add
        ' beyond that (SetRowsAndColsNum counts them) move the card group rows down.
        Dim extra_rows As Integer = m_intTableTotalRows - JALBERA_RLED_ROW_INDEX - If(m_intMemoryVersion >= 22, 1, 0)
        ' Check-box cells go in column 1 of the relay and sense group rows, which hold card
        ' counts; with 2 analog input cards at memory version 22, extra_rows is 14 - 12 - 1 = 1,
        ' so the normally-open row moves from 7 to 8.
        dg_display.CellPresentation(NO_SWITCH_CARD_ROW_INDEX + extra_rows, 1) = New DataGridViewCheckBoxCell
        dg_display.CellPresentation(NC_SWITCH_CARD_ROW_INDEX + extra_rows, 1) = New DataGridViewCheckBoxCell
        dg_display.CellPresentation(VENT_BOARD_CURTAIN_CARD_ROW_INDEX + extra_rows, 1) = New DataGridViewCheckBoxCell
        dg_display.CellPresentation(CURRENT_SENSE_CARD_ROW_INDEX + extra_rows, 1) = New DataGridViewCheckBoxCell
        dg_display.CellPresentation(JALBERA_DRIVE_ROW_INDEX + extra_rows, 1) = New DataGridViewCheckBoxCell

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        ' The rows ConvertDataFromStructureToDataTable writes: a row a card of six kinds (one
        ' unnumbered row for a kind with none), the six card group rows and, from memory version
        ' 22, the RLED row. For example, 2 analog input cards and none of the other kinds give
        ' 2 + 5 + 6 + 1 = 14.
        m_intTableTotalRows = 6 + Math.Max(1, m_objConfigurator.TotalCards(CARD_KIND.ANALOG_INPUT)) + _
            Math.Max(1, m_objConfigurator.TotalCards(CARD_KIND.DIGITAL_INPUT_CONTROL_BOARD)) + Math.Max(1, m_objConfigurator.TotalCards(CARD_KIND.ANALOG_OUTPUT_CONTROL_BOARD)) + _
            Math.Max(1, m_objConfigurator.TotalCards(CARD_KIND.SCALES)) + Math.Max(1, m_objConfigurator.TotalCards(CARD_KIND.PressureCard)) + Math.Max(1, m_objConfigurator.TotalCards(CARD_KIND.ALARM_CARD)) + _
            If(m_intMemoryVersion >= 22, 1, 0)
        ' Three columns: name, status text or card count, channel total.
        m_intTableTotalColumns = 3
    End Sub

    ''' <summary>
    ''' Rows are written in the fixed order SetRowsAndColsNum counts: six card kinds, six group
    ''' rows, then RLED; the row counter carries across every block, so adding or reordering a block
    ''' moves every later row.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim row As Integer = 0
        Dim i As Integer

        ' A kind with no cards still gets one unnumbered row showing whether CardExist reports it;
        ' otherwise each card gets a row named with its 1-based number.
        If m_objConfigurator.TotalCards(CARD_KIND.ANALOG_INPUT) = 0 Then
            dg_table.AddData(Language.Item("PP_AnalogInput"), row, 0)
            dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.ANALOG_INPUT)), row, 1)

            row = row + 1
        Else
            For i = 0 To m_objConfigurator.TotalCards(CARD_KIND.ANALOG_INPUT) - 1
                dg_table.AddData(Language.Item("PP_AnalogInput") & " - " & i + 1, row, 0)
                ' CardExist takes only the kind, so every numbered row of one kind shows the same
                ' status text.
                dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.ANALOG_INPUT)), row, 1)

                row = row + 1
            Next
        End If

        If (m_objConfigurator.TotalCards(CARD_KIND.DIGITAL_INPUT_CONTROL_BOARD) = 0) Then
            dg_table.AddData(Language.Item("PP_DigitalInput"), row, 0)
            dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.DIGITAL_INPUT_CONTROL_BOARD)), row, 1)
            row = row + 1
        Else
            For i = 0 To m_objConfigurator.TotalCards(CARD_KIND.DIGITAL_INPUT_CONTROL_BOARD) - 1
                dg_table.AddData(Language.Item("PP_DigitalInput") & " - " & i + 1, row, 0)
                dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.DIGITAL_INPUT_CONTROL_BOARD)), row, 1)

                row = row + 1
            Next
        End If


        If (m_objConfigurator.TotalCards(CARD_KIND.ANALOG_OUTPUT_CONTROL_BOARD) = 0) Then
            dg_table.AddData(Language.Item("PP_AnalogOutput"), row, 0)
            dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.ANALOG_OUTPUT_CONTROL_BOARD)), row, 1)
            row = row + 1
        Else
            For i = 0 To m_objConfigurator.TotalCards(CARD_KIND.ANALOG_OUTPUT_CONTROL_BOARD) - 1
                dg_table.AddData(Language.Item("PP_AnalogOutput") & " - " & i + 1, row, 0)
                dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.ANALOG_OUTPUT_CONTROL_BOARD)), row, 1)

                row = row + 1
            Next
        End If

        'scales 
        If (m_objConfigurator.TotalCards(CARD_KIND.SCALES) = 0) Then
            dg_table.AddData(Language.Item("PP_Scales"), row, 0)
            dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.SCALES)), row, 1)
            row = row + 1
        Else
            ' From memory version 23 on PRO controllers, each card's subtype picks its label: 1 is
            ' numbered by card index, while 104 (PP_RSU label) and 105 each use their own counter;
            ' subtypes 1, 104, 105, 104 give Scales - 1, RSU - 1, Scales - 1, RSU - 2.
            If m_intMemoryVersion >= 23 Then
                If PRO_Controllers = True Then
                    Dim rsu_num As Byte = 1
                    Dim rspu_num As Byte = 1
                    Dim s_ind As Integer
                    For s_ind = 0 To m_objConfigurator.TotalCards(CARD_KIND.SCALES) - 1 Step 1
                        SubType = m_objConfigurator.CardSubType(CARD_KIND.SCALES, s_ind)
                        If SubType = 1 Then
                            dg_table.AddData(Language.Item("PP_Scales") & " - " & s_ind + 1, row, 0)
                        ElseIf SubType = 104 Then
                            dg_table.AddData(Language.Item("PP_RSU") & " - " & rsu_num, row, 0)
                            rsu_num += 1
                        ElseIf SubType = 105 Then
                            dg_table.AddData(Language.Item("PP_Scales") & " - " & rspu_num, row, 0)
                            rspu_num += 1
                        End If

                        ' A subtype other than 1, 104 or 105 writes no name, but the row still
                        ' gets its status and the row counter still advances, keeping the count
                        ' SetRowsAndColsNum expects.
                        dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.SCALES)), row, 1)
                        row = row + 1
                    Next
                Else
                    For i = 0 To m_objConfigurator.TotalCards(CARD_KIND.SCALES) - 1
                        dg_table.AddData(Language.Item("PP_Scales") & " - " & i + 1, row, 0)
                        dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.SCALES)), row, 1)
                        row = row + 1
                    Next
                End If
            Else
                ' Before memory version 23 every scales card is numbered by index, as on non-PRO
                ' controllers.
                For i = 0 To m_objConfigurator.TotalCards(CARD_KIND.SCALES) - 1
                    dg_table.AddData(Language.Item("PP_Scales") & " - " & i + 1, row, 0)
                    dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.SCALES)), row, 1)
                    row = row + 1
                Next
            End If
        End If


        'static pressure
        If (m_objConfigurator.TotalCards(CARD_KIND.PressureCard) = 0) Then
            dg_table.AddData(Language.Item("PP_StaticPressure"), row, 0)
            dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.PressureCard)), row, 1)
            row = row + 1
        Else
            For i = 0 To m_objConfigurator.TotalCards(CARD_KIND.PressureCard) - 1
                dg_table.AddData(Language.Item("PP_StaticPressure") & " - " & i + 1, row, 0)

                dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.PressureCard)), row, 1)

                row = row + 1
            Next
        End If


        ' alarm card
        If (m_objConfigurator.TotalCards(CARD_KIND.ALARM_CARD) = 0) Then
            dg_table.AddData(Language.Item("PP_Alarm"), row, 0)

            dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.ALARM_CARD)), row, 1)

            row = row + 1
        Else
            For i = 0 To m_objConfigurator.TotalCards(CARD_KIND.ALARM_CARD) - 1
                dg_table.AddData(Language.Item("PP_Alarm") & " - " & i + 1, row, 0)

                dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.ALARM_CARD)), row, 1)

                row = row + 1
            Next
        End If

        ' From here on there is one row per card group whatever the counts are. Column 1 holds
        ' a card count rather than the status text, except for Jalbera and RLED.
        dg_table.AddData(Language.Item("PP_NC_EmergencyCard"), row, 0)
        ' Column 2 is the card count times the channels of one relay card; 2 emergency cards at 8
        ' channels per card show 2 and 16.
        dg_table.AddData(m_objConfigurator.TotalEmergencyCard, row, 1)
        dg_table.AddData(m_objConfigurator.TotalEmergencyCard * m_intNumberOfSwitchesInRelayCard, row, 2)
        row = row + 1
        dg_table.AddData(Language.Item("PP_NO_SwitchCard"), row, 0)
        dg_table.AddData(m_objConfigurator.TotalNormalyOpenRelaysCard, row, 1)
        dg_table.AddData(m_objConfigurator.TotalNormalyOpenRelaysCard * m_intNumberOfSwitchesInRelayCard, row, 2)
        row = row + 1
        dg_table.AddData(Language.Item("PP_NC_SwitchCard"), row, 0)
        dg_table.AddData(m_objConfigurator.TotalNormalyCloseRelaysCard, row, 1)
        dg_table.AddData(m_objConfigurator.TotalNormalyCloseRelaysCard * m_intNumberOfSwitchesInRelayCard, row, 2)
        row = row + 1
        dg_table.AddData(Language.Item("PP_VentBoard_CurtainCard"), row, 0)
        dg_table.AddData(m_objConfigurator.TotalWintchRelaysCard, row, 1)
        dg_table.AddData(m_objConfigurator.TotalWintchRelaysCard * m_intNumberOfSwitchesInRelayCard, row, 2)
        row = row + 1
        dg_table.AddData(Language.Item("PP_CurrentSenseCard"), row, 0)
        ' The current sense row sums two card counts, and its channel total multiplies each by the
        ' same relay channel count: 1 and 2 cards at 8 channels give 3 and 24.
        dg_table.AddData(m_objConfigurator.TotalCurrentSenseRelaysCard + m_objConfigurator.TotalWintchRelaysCurrentCard, row, 1)
        dg_table.AddData((m_objConfigurator.TotalCurrentSenseRelaysCard * m_intNumberOfSwitchesInRelayCard) + _
                         (m_objConfigurator.TotalWintchRelaysCurrentCard * m_intNumberOfSwitchesInRelayCard), row, 2)
        row = row + 1
        dg_table.AddData(Language.Item("PP_JalberaDrive"), row, 0)
        ' Jalbera shows the existence text rather than a count, and takes its channel total
        ' straight from the configurator.
        dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.JALBERA)), row, 1)
        dg_table.AddData(m_objConfigurator.TotalJalberaDriveChannels, row, 2)
        row = row + 1

        ' Written only from memory version 22, matching the extra row SetRowsAndColsNum adds; the
        ' name is the literal RLED rather than a localized text, and column 2 appends " CH" to the
        ' channel count.
        If m_intMemoryVersion >= 22 Then
            dg_table.AddData("RLED", row, 0)
            dg_table.AddData(CradExistString(m_objConfigurator.CardExist(CARD_KIND.RLED)), row, 1)
            dg_table.AddData(m_objConfigurator.TotalRledInChannels & " CH", row, 2)
        End If

    End Sub

    ''' <summary>
    ''' IIf evaluates both texts and returns an Object, converted to String on return; a False
    ''' status gives the not-exist text.
    ''' </summary>
    Private Function CradExistString(ByVal ExistStatus As Boolean) As String

        Return IIf(ExistStatus = True, CARD_EXIST_STRING, CARD_NOT_EXIST_STRING)

    End Function
End Class

#End Region

#Region " Structures "

''' <summary>
''' Backup status record: two battery states, cycle on and off times, P_Set and two temperatures;
''' index 0 and 1 are the two emergency card slots the grid shows.
''' </summary>
Structure EmergencyStatus_Struct
    ''' <summary>
    ''' VBFixedArray(1) means upper bound 1, two elements, but the array itself stays Nothing until
    ''' Initialize allocates it.
    ''' </summary>
    <VBFixedArray(1)> Dim Battery() As Byte
    Dim Cycle_On As Int16
    Dim Cycle_Off As Int16
    Dim P_Set As Single
    <VBFixedArray(1)> Dim temp() As Single

    ''' <summary>
    ''' Must run before any element is read or written; ReDim with bound 1 allocates two elements
    ''' for each array.
    ''' </summary>
    Sub Initialize()
        ReDim Battery(1), temp(1)
    End Sub
End Structure
''' <summary>
''' Read-only two-column grid of the backup status, filling temperatures and batteries by slot from
''' _EmergencyCardsData, or from the configurator's emergency card count when no card data is set.
''' </summary>
Public Class EmergencyStatus
    Inherits cPlatinumProTable

    Private emerg As EmergencyStatus_Struct
    ''' <summary>
    ''' A count of 0 selects the switch-card layout in ConvertDataFromStructureToDataTable; any
    ''' other count selects the card-location layout.
    ''' </summary>
    Dim _EmergencyCardsData As modConsts.Relay_Card_Info
    Sub New()
        m_intTableCommandID = 78
        ' Allocates the two-element arrays so CopyDataVer1 can fill them.
        emerg.Initialize()
        _EmergencyCardsData.count = 0
        _ShowColumnsHeader = False
    End Sub

    ''' <summary>
    ''' Typed as Object: the setter converts the value to Relay_Card_Info, so a value of another
    ''' type fails the conversion, and Nothing gives an empty record with count 0.
    ''' </summary>
    Public Property EmergencyCardsData As Object
        Get
            Return _EmergencyCardsData
        End Get
        Set(value As Object)
            _EmergencyCardsData = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only table version 1 has a layout; for any other Table_Version nothing is copied and
        ' emerg keeps its previous values.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The last argument steps by each field's size (1, 1, 2, 2, 4, 4 bytes), so the fields lie
        ' back to back in conv_buf from position 1 through 18, and the same calls serve both
        ' directions through data_direction.
        Utilities.ElementConverter(conv_buf, emerg.Battery(0), data_direction, 1)
        Utilities.ElementConverter(conv_buf, emerg.Battery(1), data_direction, 2)
        Utilities.ElementConverter(conv_buf, emerg.Cycle_On, data_direction, 3)
        Utilities.ElementConverter(conv_buf, emerg.Cycle_Off, data_direction, 5)
        Utilities.ElementConverter(conv_buf, emerg.P_Set, data_direction, 7)
        Utilities.ElementConverter(conv_buf, emerg.temp(0), data_direction, 11)
        Utilities.ElementConverter(conv_buf, emerg.temp(1), data_direction, 15)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        ' Rows 0 and 2, the first temperature and P_Set, show one decimal; row 1 keeps the default
        ' format.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"

        Return True
    End Function

    ''' <summary>
    ''' Seven rows: temperatures of slots 0 and 1, P_Set, batteries of slots 0 and 1, cycle on,
    ''' cycle off.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 7


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Row captions come from PP_Backup_Status_Caption0 to 6 by row index.
            dg_table.AddData(Language.Item("PP_Backup_Status_Caption" & i), i, 0)
        Next

        ' Both helpers fill only rows 0, 1, 3 and 4; rows 2, 5 and 6 are written below for either
        ' layout.
        If _EmergencyCardsData.count = 0 Then
            UpdateDataGrid_withSwitchCard(dg_table)
        Else
            UpdateDataGrid_withPCI(dg_table)
        End If

        ' P_Set passes through TempToView like the temperatures, while the cycle times are shown
        ' as stored.
        dg_table.AddData(TempToView(emerg.P_Set, False), 2, 1)
        dg_table.AddData(emerg.Cycle_On, 5, 1)
        dg_table.AddData(emerg.Cycle_Off, 6, 1)
    End Sub

    Private Sub UpdateDataGrid_withPCI(ByRef dg_table As datagridTable)

        ' Slot rows start as n/a, and only the slots of present cards are overwritten.
        dg_table.AddData(Language.Item("PP_na"), 0, 1)
        dg_table.AddData(Language.Item("PP_na"), 1, 1)
        dg_table.AddData(Language.Item("PP_na"), 3, 1)
        dg_table.AddData(Language.Item("PP_na"), 4, 1)

        Dim j As Int32
        Dim EmergencyCardNum As Int32
        For j = 0 To _EmergencyCardsData.count - 1
            ' With one card, its location picks the slot: 7 gives slot 0 and 8 gives slot 1, and
            ' any other location leaves slot 0, the value EmergencyCardNum starts with; one card
            ' at location 8 fills rows 1 and 4 while rows 0 and 3 stay n/a.
            If _EmergencyCardsData.count = 1 Then ' situation only one emergency is connected 
                If _EmergencyCardsData.card_location(0) = 7 Then
                    EmergencyCardNum = 0
                End If
                If _EmergencyCardsData.card_location(0) = 8 Then
                    EmergencyCardNum = 1
                End If
            Else

                ' With more than one card, the loop index is the slot.
                EmergencyCardNum = j

            End If
            ' A temperature equal to 100 shows --- instead of a value; the switch-card layout
            ' shows n/a for the same case.
            If emerg.temp(EmergencyCardNum) = 100 Then
                dg_table.AddData("---", EmergencyCardNum, 1)
            Else
                dg_table.AddData(TempToView(emerg.temp(EmergencyCardNum), False), EmergencyCardNum, 1)
            End If


            ' Battery states 0, 1 and 2 map to three texts in row slot + 3; any other value leaves
            ' the n/a written above.
            If emerg.Battery(EmergencyCardNum) = 0 Then
                dg_table.AddData(Language.Item("PP_Backup_Status_Batt0"), EmergencyCardNum + 3, 1)
            ElseIf emerg.Battery(EmergencyCardNum) = 1 Then
                dg_table.AddData(Language.Item("PP_Backup_Status_Batt1"), EmergencyCardNum + 3, 1)
            ElseIf emerg.Battery(EmergencyCardNum) = 2 Then
                dg_table.AddData(Language.Item("PP_Backup_Status_Batt2"), EmergencyCardNum + 3, 1)
            End If
        Next

    End Sub

    Private Sub UpdateDataGrid_withSwitchCard(ByRef dg_table As datagridTable)
        Dim i As Integer
        Dim EmergencyNum As Boolean

        ' With exactly two emergency cards both slots are shown: temperatures in rows 0 and 1,
        ' batteries in rows 3 and 4, and a temperature of 100 shown as n/a.
        If m_objConfigurator.TotalEmergencyCard = 2 Then
            For i = 0 To 1
                If emerg.temp(i) = 100 Then
                    dg_table.AddData(Language.Item("PP_na"), i, 1)
                Else
                    dg_table.AddData(TempToView(emerg.temp(i), False), i, 1)
                End If

                ' A battery value outside 0 to 2 writes no cell here, unlike the card-location
                ' layout, which pre-fills n/a.
                If emerg.Battery(i) = 0 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt0"), i + 3, 1)
                ElseIf emerg.Battery(i) = 1 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt1"), i + 3, 1)
                ElseIf emerg.Battery(i) = 2 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt2"), i + 3, 1)
                End If
            Next
        Else
            ' The condition holds only when the count is 1 (1 Mod 2 is 1); then slot 0 is shown
            ' and the slot 1 rows get n/a.
            If m_objConfigurator.TotalEmergencyCard = 1 And m_objConfigurator.TotalEmergencyCard Mod 2 <> 0 Then
                EmergencyNum = True
            End If

            If EmergencyNum Then

                If emerg.temp(0) = 100 Then
                    dg_table.AddData(Language.Item("PP_na"), 0, 1)
                Else
                    dg_table.AddData(TempToView(emerg.temp(0), False), 0, 1)
                End If

                If emerg.Battery(0) = 0 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt0"), 3, 1)
                ElseIf emerg.Battery(0) = 1 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt1"), 3, 1)
                ElseIf emerg.Battery(0) = 2 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt2"), 3, 1)
                End If

                dg_table.AddData(Language.Item("PP_na"), 1, 1)
                dg_table.AddData(Language.Item("PP_na"), 4, 1)

            Else

                ' Any other count, 0 or more than 2, shows slot 1 in rows 1 and 4 and marks the
                ' slot 0 rows as n/a.
                If emerg.temp(1) = 100 Then
                    dg_table.AddData(Language.Item("PP_na"), 1, 1)
                Else
                    dg_table.AddData(TempToView(emerg.temp(1), False), 1, 1)
                End If

                If emerg.Battery(1) = 0 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt0"), 4, 1)
                ElseIf emerg.Battery(1) = 1 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt1"), 4, 1)
                ElseIf emerg.Battery(1) = 2 Then
                    dg_table.AddData(Language.Item("PP_Backup_Status_Batt2"), 4, 1)
                End If


                dg_table.AddData(Language.Item("PP_na"), 0, 1)
                dg_table.AddData(Language.Item("PP_na"), 3, 1)

            End If

        End If


    End Sub

End Class

#End Region
