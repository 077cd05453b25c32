' Extends the 406 system-parameters table: initialization picks related table objects out by
' runtime type name, keeps them in fields, links the radiant heater table into the temperature
' curve and builds the active feed bin choices from the silo count. Grid preparation turns the
' listed combo rows into combo box cells and fills their choices from relay names, water-and-feed
' cycle options, the feed bin list, an in/out text list or language strings. InitializeTable must
' run first, since PrepareGridForDisplay reads the water-and-feed table and feeder list it sets.
' Option Strict Off allows the Object items to be assigned to typed fields.
Option Strict Off

Imports System.Windows.Forms
Imports Controller_406_Tables
Imports Controller_405_Tables


Imports DalnoMex
Imports Ralsator

Partial Public Class SystemParameters
    Inherits Controller_406_Tables.SystemParameters

    'Sys_406
    Private m_objSys_VariabletHeaters As Controller_406_Tables.Sys_VariabletHeaters


    Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object _
                                         , Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' Runs the base initialization before the loop reads _RelatedObjects and the inherited
        ' fields.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        Dim i As Integer
        For i = 0 To _RelatedObjects.Count - 1
            ' Only the simple type name is compared, and objects whose type matches no case are
            ' ignored.
            Select Case _RelatedObjects(i).GetType.Name

                Case "Sys_Temp_Curve"
                    m_objSys_Temp_Curve = _RelatedObjects(i)

                Case "Sys_RadiantHeaters"
                    m_objSys_RadiantHeaters = _RelatedObjects(i)
                    ' The link needs Sys_Temp_Curve to appear earlier in the related objects than
                    ' Sys_RadiantHeaters.
                    m_objSys_Temp_Curve.RadiantHeatersSetPointTable = m_objSys_RadiantHeaters

                Case "Sys_VariabletHeaters"
                    m_objSys_VariabletHeaters = _RelatedObjects(i)

                Case "Sys_VentilationLevels"
                    m_objSys_VentilationLevels = _RelatedObjects(i)

                Case "Sys_StirFan"
                    m_objSys_StirFan = _RelatedObjects(i)

                Case "Sys_StaticPressure"
                    m_objSys_StaticPressure = _RelatedObjects(i)

                Case "Sys_CoolPad"
                    m_objSys_CoolPad = _RelatedObjects(i)

                Case "Sys_Foggers"
                    m_objSys_Foggers = _RelatedObjects(i)

                Case "Sys_Humidity"
                    m_objSys_Humidity = _RelatedObjects(i)

                Case "Sys_SoftMinMaxLevel"
                    m_objSys_SoftMinMaxLevel = _RelatedObjects(i)

                Case "Sys_VentAndCurtainLevels"
                    m_objSys_VentAndCurtainLevels = _RelatedObjects(i)

                Case "FeedQuantityUpdate"
                    m_objFeedQuantityUpdate = _RelatedObjects(i)

                Case "ActiveSilo"
                    m_objActiveSilo = _RelatedObjects(i)

                Case "Sys_EmergencySet"
                    m_objSys_EmergencySet = _RelatedObjects(i)

                Case "Sys_Alarm_Setting"
                    m_objSys_Alarm_Setting = _RelatedObjects(i)

                Case "Sys_MinimumVentTimer"
                    m_objSys_MinimumVentTimer = _RelatedObjects(i)

                Case "Sys_CO2"
                    m_objSys_CO2 = _RelatedObjects(i)

                Case "Sys_WaterAndFeed"
                    m_objSys_WaterAndFeed = _RelatedObjects(i)

                Case "Sys_STDFoggers"
                    m_objSys_STDFoggers = _RelatedObjects(i)

                Case "Sys_STDVar_Speed"
                    m_objSys_STDVar_Speed = _RelatedObjects(i)

            End Select
        Next
        ' Starts with three choices: the combined entry, then bin 1 and bin 2.
        m_strListActiveFeeder.AddRange(New String() {Language("PP_Both") _
                                                     , Language("PP_ActiveFeedBin") & "1" _
                                                     , Language("PP_ActiveFeedBin") & "2"})
        ' Requires a FeedQuantityUpdate object among the related objects.
        m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos
        ' With four silos the list becomes five entries: index 0 is replaced by the all-bins text,
        ' followed by bins 1 to 4.
        If m_intNumberOfSilos = 4 Then
            m_strListActiveFeeder.AddRange(New String() {Language("PP_ActiveFeedBin") & "3" _
                                                         , Language("PP_ActiveFeedBin") & "4"})
            m_strListActiveFeeder(0) = Language("PP_All")
        End If
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 holds read-only labels and column 1 the centered values.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        Dim i, j As Integer
        Dim row As combo_def
        ' Every combo row gets its combo cell first, so the second pass only has to add list
        ' items.
        For i = 0 To combo_rows.Count - 1
            row = combo_rows.Item(i)
            dg_display.CellPresentation(row.grid_row, 1) = New DataGridViewComboBoxCell
        Next
        Dim enRelay As Controller_406_Tables.modConsts.Relays

        For i = 0 To combo_rows.Count - 1
            row = combo_rows.Item(i)
            enRelay = 0
            ' The range is inclusive, so a row gets nof_combo_rows + 1 items.
            For j = 0 To row.nof_combo_rows
                If row.name = "RelayCode_" Then
                    If j > 0 Then
                        ' enRelay is reset to 0 for each row, so the first nonzero index starts
                        ' from 65 before being passed to Utilities.increase; index 0 always uses
                        ' relay code 0.
                        If enRelay = 0 Then enRelay = 65
                        dg_display.ComboCellList(row.grid_row, 1) = GetRelayLanguageString(Utilities.increase(enRelay))
                    Else
                        dg_display.ComboCellList(row.grid_row, 1) = GetRelayLanguageString(0)
                    End If
                ElseIf row.name = "FeedCycle" Then
                    ' Indexes past the table's option count are skipped, so the list can be
                    ' shorter than nof_combo_rows + 1.
                    If j < m_objSys_WaterAndFeed.NofFeedCycleOptions Then
                        dg_display.ComboCellList(row.grid_row, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(j)
                    End If
                ElseIf row.name = "PP_ActiveFeedBin" Then
                    ' j indexes the feeder list directly, so nof_combo_rows must stay below its
                    ' count (3 entries, or 5 with four silos).
                    dg_display.ComboCellList(row.grid_row, 1) = m_strListActiveFeeder(j)
                ElseIf row.name = "PP_Out_In" Then
                    dg_display.ComboCellList(row.grid_row, 1) = m_listStrInOutAtticText(j)
                Else
                    ' The language key is the row name with the index appended, e.g. a row named
                    ' "Mode_" at j = 2 reads "Mode_2".
                    dg_display.ComboCellList(row.grid_row, 1) = Language(row.name & j)
                End If
            Next
        Next
        For i = 0 To Me.header_rows_list.Count - 1
            dg_display.SetRowAsHeader(Me.header_rows_list.Item(i), 0)
        Next
        For i = 0 To Decimal_rows.Count - 1
            ' Decimal rows show one decimal place, so 12.34 displays as 12.3.
            dg_display.CellFormat(Decimal_rows.Item(i), 1) = "{0:0.0}"
        Next
        Return True
    End Function


End Class
