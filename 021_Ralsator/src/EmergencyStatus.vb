' Converts a status block of two temperature readings, two battery codes, P_Set and two cycle
' values into a read-only grid of seven rows and two columns. CopyData moves bytes between
' conv_buf and emerg at fixed offsets. ConvertDataFromStructureToDataTable then writes the
' captions and values in one of two layouts. The card-list layout is used when EmergencyCardsData
' reports cards; otherwise the switch-card layout follows m_intArrayEmergencyCardSlotLocation.
' Only table version 1 is handled: for any other version, copying, row setup and grid filling do
' nothing.
Imports DalnoMex
Imports SolnoLio

Public Class EmergencyStatus
    Inherits cPlatinumTable

    ''' <summary>
    ''' Filled by CopyDataVer1 with two Battery codes, two temp readings, P_Set, Cycle_On and
    ''' Cycle_Off; UpdateDataGridVer1 reads all of them.
    ''' </summary>
    Private emerg As EmergencyStatus_Struct
    ''' <summary>
    ''' Card count and card locations; a count of 0 selects the switch-card layout in
    ''' UpdateDataGridVer1.
    ''' </summary>
    Private _EmergencyCardsData As Relay_Card_Info


    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 78
        emerg.Initialize()

        ' Starting at 0 keeps the switch-card layout in use until a card list with a nonzero count
        ' is assigned.
        _EmergencyCardsData.count = 0
        _ShowColumnsHeader = False
    End Sub


    ''' <summary>
    ''' Declared without a type, so the Relay_Card_Info value is passed as Object, and any value
    ''' that is set must convert back to Relay_Card_Info.
    ''' </summary>
    Public Property EmergencyCardsData()
        Get
            Return _EmergencyCardsData
        End Get
        Set(ByVal value)
            _EmergencyCardsData = value
        End Set
    End Property

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        'byte situation for lowlevel
        Utilities.ElementConverter(conv_buf, emerg.Battery(0), data_direction, 1)
        Utilities.ElementConverter(conv_buf, emerg.Battery(1), data_direction, 2)
        ' The offsets 1, 2, 3, 5, 7, 11 and 15 leave gaps of 1 byte after each Battery value, 2
        ' after each cycle value and 4 from P_Set on, so moving or resizing one field shifts every
        ' later offset.
        Utilities.ElementConverter(conv_buf, emerg.Cycle_On, data_direction, 3)
        Utilities.ElementConverter(conv_buf, emerg.Cycle_Off, data_direction, 5)
        Utilities.ElementConverter(conv_buf, emerg.P_Set, data_direction, 7)
        Utilities.ElementConverter(conv_buf, emerg.temp(0), data_direction, 11)
        Utilities.ElementConverter(conv_buf, emerg.temp(1), data_direction, 15)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If MyBase.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 holds the captions on the left and column 1 holds the values, centred.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True
        ' One decimal is shown in cells (0,1) and (2,1), the same index pairs UpdateDataGridVer1
        ' uses for temp(0) and P_Set.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"

        Return True
    End Function

    '''
    ''' <summary>
    ''' Fixed number of colums and rows for table defined here. For those with flexible number of columns see special Overrides Function for
    ''' XXXclass_flexible.
    ''' This function must be overriden in all classes and should containd code similar to this example:
    ''' m_intTableTotalColumns = MN_CAL_DISPLAY_X
    ''' m_intTableTotalRows = MN_CAL_DISPLAY_Y
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetRowsAndColsNum()
        If MyBase.Table_Version = 1 Then
            ' Rows 0 and 1 are temperatures, 2 is P_Set, 3 and 4 are battery states, 5 is Cycle_On
            ' and 6 is Cycle_Off.
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 7
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' Captions come from the keys PP_Backup_Status_Caption0 to Caption6, so SetRowsAndColsNum
        ' must already have set m_intTableTotalRows.
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Language("PP_Backup_Status_Caption" & i), i, 0)
        Next

        ' A card count of 0 selects the switch-card layout, and any other count uses the card
        ' list.
        If _EmergencyCardsData.count = 0 Then
            UpdateDataGrid_withSwitchCard(dg_table)
        Else
            UpdateDataGrid_withPCI(dg_table)
        End If

        ' P_Set, Cycle_On and Cycle_Off are written the same way in both layouts, after the
        ' layout-specific rows.
        dg_table.AddData(TempToView(emerg.P_Set, False), 2, 1)
        dg_table.AddData(emerg.Cycle_On, 5, 1)
        dg_table.AddData(emerg.Cycle_Off, 6, 1)
    End Sub

    Private Sub UpdateDataGrid_withPCI(ByRef dg_table As DalnoMex.datagridTable)
        Dim i, k As Integer

        ' Rows 0, 1, 3 and 4 start as n/a, so an absent card, or a battery code outside 0 to 2,
        ' leaves n/a in place.
        dg_table.AddData(Language("PP_na"), 0, 1)
        dg_table.AddData(Language("PP_na"), 1, 1)
        dg_table.AddData(Language("PP_na"), 3, 1)
        dg_table.AddData(Language("PP_na"), 4, 1)

        For i = 0 To _EmergencyCardsData.count - 1

            ' With one card, its location picks the row pair: 7 gives k = 0 (rows 0 and 3), 8
            ' gives k = 1 (rows 1 and 4), and any other location leaves k at its initial 0. With
            ' more than one card, card i uses rows i and i + 3.
            If _EmergencyCardsData.count = 1 Then
                If _EmergencyCardsData.card_location(0) = 7 Then
                    k = 0
                End If
                If _EmergencyCardsData.card_location(0) = 8 Then
                    k = 1
                End If
            Else
                k = i
            End If

            '-----NOTICE-----
            '---we asume that the bottom board is Card 1---

            ' define tempreture or drop id
            If emerg.temp(k) = 100 Then

                ' A temp of 100 shows --- in this layout, while the switch-card layout shows the
                ' n/a text instead.
                dg_table.AddData("---", k, 1)

            Else

                dg_table.AddData(TempToView(emerg.temp(k), False), k, 1)

            End If

            '---define battery
            If emerg.Battery(k) = 0 Then
                ' Battery codes 0, 1 and 2 map to the captions Batt0 to Batt2 in row k + 3.
                dg_table.AddData(Language("PP_Backup_Status_Batt0"), k + 3, 1)
            ElseIf emerg.Battery(k) = 1 Then
                dg_table.AddData(Language("PP_Backup_Status_Batt1"), k + 3, 1)
            ElseIf emerg.Battery(k) = 2 Then
                dg_table.AddData(Language("PP_Backup_Status_Batt2"), k + 3, 1)
            End If

        Next
    End Sub


    Private Sub UpdateDataGrid_withSwitchCard(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        ' _one_dub becomes True only for a single card in an odd slot location.
        Dim _one_dub As Boolean = False

        ' With two cards, card i fills temperature row i and battery row i + 3. A temp of 100
        ' shows n/a, and a battery code outside 0 to 2 writes nothing.
        If m_intArrayEmergencyCardSlotLocation.Count = 2 Then
            For i = 0 To 1
                If emerg.temp(i) = 100 Then


                    dg_table.AddData(Language("PP_na"), i, 1)

                Else
                    dg_table.AddData(TempToView(emerg.temp(i), False), i, 1)
                End If

                '---define battery
                If emerg.Battery(i) = 0 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt0"), i + 3, 1)
                ElseIf emerg.Battery(i) = 1 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt1"), i + 3, 1)
                ElseIf emerg.Battery(i) = 2 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt2"), i + 3, 1)
                End If
            Next
        Else
            ' Mod 2 <> 0 tests for an odd slot: slot 3 gives 1 and takes the first-field branch,
            ' while slot 4 gives 0 and falls to the second-field branch.
            If m_intArrayEmergencyCardSlotLocation.Count = 1 AndAlso m_intArrayEmergencyCardSlotLocation(0) Mod 2 <> 0 Then
                _one_dub = True
            End If
            If _one_dub Then
                '---this is APP to APP for only one card. we ever display in this case only the first field- we don't care
                '--if the card is bottom or top...

                If emerg.temp(0) = 100 Then
                    dg_table.AddData(Language("PP_na"), 0, 1)
                Else
                    dg_table.AddData(TempToView(emerg.temp(0), False), 0, 1)
                End If

                If emerg.Battery(0) = 0 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt0"), 3, 1)
                ElseIf emerg.Battery(0) = 1 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt1"), 3, 1)
                ElseIf emerg.Battery(0) = 2 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt2"), 3, 1)
                End If
                dg_table.AddData(Language("PP_na"), 1, 1)
                dg_table.AddData(Language("PP_na"), 4, 1)
            Else
                ' This branch runs for one card in an even slot, and also for a slot count of 0 or
                ' more than 2. temp(1) and Battery(1) fill rows 1 and 4, and rows 0 and 3 get n/a.
                If emerg.temp(1) = 100 Then
                    ' A reading of 100 is the sensor error and shows n/a.
                    dg_table.AddData(Language("PP_na"), 1, 1)
                Else
                    dg_table.AddData(TempToView(emerg.temp(1), False), 1, 1)
                End If

                If emerg.Battery(1) = 0 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt0"), 4, 1)
                ElseIf emerg.Battery(1) = 1 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt1"), 4, 1)
                ElseIf emerg.Battery(1) = 2 Then
                    dg_table.AddData(Language("PP_Backup_Status_Batt2"), 4, 1)
                End If
                dg_table.AddData(Language("PP_na"), 0, 1)
                dg_table.AddData(Language("PP_na"), 3, 1)
            End If


        End If

    End Sub


End Class
