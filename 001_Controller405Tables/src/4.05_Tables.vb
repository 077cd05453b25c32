' Extends the 4.03 system-parameter table so that it picks up more settings objects and shows them
' in a grid. InitializeTable runs first: it keeps each related object in a field picked by its
' runtime type name, and it builds the active-feeder choice list from the silo count.
' PrepareGridForDisplay then uses those fields and lists to fill the combo-box rows, mark header
' and one-decimal rows, and lock a block of rows based on the silo count.
Imports Ralsator
Imports SolnoLio
Imports DalnoMex
Partial Public Class SystemParameters
    Inherits Controller_403_Tables.SystemParameters


    Protected m_objSys_STDFoggers As Sys_STDFoggers
    Protected m_objSys_STDVar_Speed As Sys_STDVar_Speed

    Protected m_objSys_Light As Sys_Light

    ''' <summary>
    ''' First row of the block that PrepareGridForDisplay makes read-only; the block covers this row
    ''' plus m_intNumberOfSilos more rows.
    ''' </summary>
    Protected StartRowToLockCell As Int16


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        ' The base call runs first, so _RelatedObjects is ready before the loop reads it.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


        ' Any object whose type name matches no case is skipped, and a later object of the same
        ' type overwrites the earlier one.
        For i As Integer = 0 To _RelatedObjects.Count - 1

            Select Case _RelatedObjects(i).GetType().Name
                Case "Sys_Temp_Curve"
                    Me.m_objSys_Temp_Curve = _RelatedObjects(i)

                Case "Sys_RadiantHeaters"
                    m_objSys_RadiantHeaters = _RelatedObjects(i)
                    ' This uses m_objSys_Temp_Curve, so a Sys_Temp_Curve must already be set
                    ' (earlier in the list or by the base) when a Sys_RadiantHeaters object turns
                    ' up.
                    Me.m_objSys_Temp_Curve.RadiantHeatersSetPointTable = m_objSys_RadiantHeaters

                Case "Sys_VentilationLevels"
                    Me.m_objSys_VentilationLevels = _RelatedObjects(i)


                Case "Sys_StirFan"
                    Me.m_objSys_StirFan = _RelatedObjects(i)

                Case "Sys_StaticPressure"
                    Me.m_objSys_StaticPressure = _RelatedObjects(i)

                Case "Sys_CoolPad"
                    Me.m_objSys_CoolPad = _RelatedObjects(i)


                Case "Sys_Foggers"
                    Me.m_objSys_Foggers = _RelatedObjects(i)

                Case "Sys_Humidity"
                    Me.m_objSys_Humidity = _RelatedObjects(i)

                Case "Sys_SoftMinMaxLevel"
                    Me.m_objSys_SoftMinMaxLevel = _RelatedObjects(i)

                Case "Sys_VentAndCurtainLevels"
                    Me.m_objSys_VentAndCurtainLevels = _RelatedObjects(i)

                Case "Sys_Light"
                    Me.m_objSys_Light = _RelatedObjects(i)


                Case "FeedQuantityUpdate"

                    Me.m_objFeedQuantityUpdate = _RelatedObjects(i)


                Case "ActiveSilo"

                    Me.m_objActiveSilo = _RelatedObjects(i)

                Case "Sys_EmergencySet"
                    Me.m_objSys_EmergencySet = _RelatedObjects(i)

                Case "Sys_Alarm_Setting"
                    Me.m_objSys_Alarm_Setting = _RelatedObjects(i)


                Case "Sys_MinimumVentTimer"
                    Me.m_objSys_MinimumVentTimer = _RelatedObjects(i)

                Case "Sys_CO2"
                    Me.m_objSys_CO2 = _RelatedObjects(i)

                Case "Sys_WaterAndFeed"
                    Me.m_objSys_WaterAndFeed = _RelatedObjects(i)

                Case "Sys_STDFoggers"
                    Me.m_objSys_STDFoggers = _RelatedObjects(i)


                Case "Sys_STDVar_Speed"
                    Me.m_objSys_STDVar_Speed = _RelatedObjects(i)


            End Select
        Next


        ' The list always starts as "Both", bin 1, bin 2, in that order, because the
        ' PP_ActiveFeedBin combo looks entries up by position k.
        m_strListActiveFeeder.AddRange(New String() {Language("PP_Both"), Language("PP_ActiveFeedBin") & "1", Language("PP_ActiveFeedBin") & "2"})


        m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos

        ' With four silos the list grows to five entries and its first entry becomes "All", for
        ' example All, bin 1, bin 2, bin 3, bin 4.
        If m_intNumberOfSilos = 4 Then
            m_strListActiveFeeder.AddRange(New String() {Language("PP_ActiveFeedBin") & "3", Language("PP_ActiveFeedBin") & "4"})
            m_strListActiveFeeder(0) = Language("PP_All")
        End If

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        ' Column 0 holds the row labels, so users can only edit column 1.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True


        For i = 0 To combo_rows.Count - 1
            Dim p As combo_def = combo_rows(i)
            ' Every combo row is turned into a combo cell in this pass, before any item lists are
            ' filled in the next loop.
            dg_display.CellPresentation(p.grid_row, 1) = New DataGridViewComboBoxCell
        Next


        For i = 0 To combo_rows.Count - 1
            Dim p As combo_def = combo_rows(i)
            ' Temp is reset for each combo row, so relay numbering starts again for every row.
            Dim Temp As Relays = Relays.NONE

            ' The range is inclusive, so each row gets nof_combo_rows + 1 candidate items.
            For k = 0 To p.nof_combo_rows
                If p.name = "RelayCode_" Then
                    If k > 0 Then
                        If Temp = Relays.NONE Then Temp = Relays.TUN_FAN1
                        ' Item 0 is relay code 0; the later items come from Utilities.increase
                        ' applied to Temp, starting from TUN_FAN1.
                        dg_display.ComboCellList(p.grid_row, 1) = GetRelayLanguageString(Utilities.increase(Temp))
                    Else

                        dg_display.ComboCellList(p.grid_row, 1) = GetRelayLanguageString(0)

                    End If

                ElseIf p.name = "FeedCycle" Then

                    ' When nof_combo_rows is larger than the number of feed-cycle options, the
                    ' extra k values add nothing.
                    If k < m_objSys_WaterAndFeed.NofFeedCycleOptions Then
                        dg_display.ComboCellList(p.grid_row, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(k)
                    End If

                ElseIf p.name = "Sys_Light_Struct.Signal" Then

                    Dim str = GetRelayLanguageString(Utilities.increase(Temp))
                    dg_display.ComboCellList(p.grid_row, 1) = str

                    If Temp = 1 Then
                        Temp = Relays.LIGHT1
                    End If


                ElseIf p.name = "PP_ActiveFeedBin" Then
                    ' k is used directly as an index, so nof_combo_rows + 1 must not be more than
                    ' the number of entries built in InitializeTable.
                    dg_display.ComboCellList(p.grid_row, 1) = m_strListActiveFeeder(k)
                ElseIf p.name = "PP_Out_In" Then
                    dg_display.ComboCellList(p.grid_row, 1) = m_listStrInOutAtticText(k)
                Else

                    ' The language key is the row name followed by the index, for example "Mode"
                    ' gives "Mode0", "Mode1" and so on.
                    dg_display.ComboCellList(p.grid_row, 1) = Language(p.name & k)
                End If

            Next

        Next


        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next


        For i = 0 To Decimal_rows.Count - 1
            ' Shows one decimal place, so 12.34 appears as 12.3.
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next


        ' Both ends are included: start row 10 with 4 silos locks rows 10 through 14.
        For i As Integer = StartRowToLockCell To StartRowToLockCell + m_intNumberOfSilos

            dg_display.TheDataGrid.Rows(i).ReadOnly = True

        Next

        Return True

    End Function


End Class
