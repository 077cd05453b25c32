' Gathers the system-parameter tables into one two-column grid. InitializeTable sorts the related
' table objects into typed fields by runtime type name and builds the feeder-bin and
' Out/Inside/Attic option texts. PrepareGridForDisplay turns the recorded combo rows into
' drop-down cells with those texts, marks header rows, formats decimal rows and locks the silo
' rows. TransmitData copies every related table from form to structure and sends all of them
' except FeedQuantityUpdate. UpdateVariables reports silo quantities only while m_boolUpdateSilo
' is set, and TransmitData clears that flag.
Imports SolnoLio

Partial Public Class SystemParameters
    Inherits cPlatinumTable

#Region "VariableDeclaration"
    Protected m_objSys_Foggers As Controller_403_Tables.Sys_Foggers
    ''' <summary>
    ''' Declared as Object, so members of the humidity table are reached late-bound.
    ''' </summary>
    Protected m_objSys_Humidity As Object
    Protected m_objSys_SoftMinMaxLevel As Controller_403_Tables.Sys_SoftMinMaxLevel
    Protected m_objFeedQuantityUpdate As Ralsator.FeedQuantityUpdate
    Protected m_objActiveSilo As Ralsator.ActiveSilo
    ''' <summary>
    ''' Also typed Object and used late-bound, like the humidity table.
    ''' </summary>
    Protected m_objSys_CO2 As Object

    Protected m_objListSysTables As New Collection
    Protected ParamsFormat As New Collection
    Protected SearchedValue As Object = "" 'Object to search for Special cases
    'When rows Leave blank separator: When contains the number of separator in the row
    'When rows is 0 it means that the row is a "Combo row" means that the data in this row is a value that represent a constand value under a list of values.
    Protected header_rows() As Byte
    Protected header_rows_list As New List(Of Integer)
    ''' <summary>
    ''' Holds DalnoMex.combo_def entries; PrepareGridForDisplay casts each one to read its grid row,
    ''' option count and name.
    ''' </summary>
    Protected combo_rows As New List(Of Object)
    ''' <summary>
    ''' Grid row indices, converted with CInt, whose value cell shows one decimal place.
    ''' </summary>
    Protected Decimal_rows As New List(Of Object)
    Protected m_strListActiveFeeder As New List(Of String)
    Protected m_boolUpdateSilo As Boolean = False
    Protected m_listStrInOutAtticText As New List(Of String)
    ''' <summary>
    ''' First of the m_intNumberOfSilos + 1 consecutive grid rows that PrepareGridForDisplay makes
    ''' read-only.
    ''' </summary>
    Protected StartRowToLockCell As Short
#End Region

#Region "InitializeTable"
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 57
        ' Row labels sit in column 0, so the grid shows no column header line.
        Me._ShowColumnsHeader = False
        m_strTableName = "SystemParameters"
    End Sub
#End Region

#Region "ReadData"
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' Returns success without reading anything.
        Return True
    End Function
#End Region

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Objects are matched by runtime type name; an object whose type matches no case is
        ' ignored.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType().Name
                Case "Sys_Temp_Curve"
                    m_objSys_Temp_Curve = _RelatedObjects(i)
                Case "Sys_RadiantHeaters"
                    m_objSys_RadiantHeaters = _RelatedObjects(i)
                    ' Links the curve to the heaters table, so a Sys_Temp_Curve object must come
                    ' before Sys_RadiantHeaters in the list.
                    m_objSys_Temp_Curve.RadiantHeatersSetPointTable = m_objSys_RadiantHeaters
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
                Case "Sys_Light"
                    m_objSys_Light = _RelatedObjects(i)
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
            End Select
        Next
        ' Needs a FeedQuantityUpdate among the related objects, since the field is used here
        ' without a check.
        m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos

        '-- Preparing List of Active Feeders
        m_strListActiveFeeder.AddRange(New String() {Language("PP_Both"), Language("PP_ActiveFeedBin") & "1", Language("PP_ActiveFeedBin") & "2"})
        ' With 4 silos the list grows from 3 to 5 entries and its first entry changes from "Both"
        ' to "All".
        If m_intNumberOfSilos = 4 Then
            m_strListActiveFeeder.AddRange(New String() {Language("PP_ActiveFeedBin") & "3", Language("PP_ActiveFeedBin") & "4"})
            m_strListActiveFeeder(0) = Language("PP_All")
        End If
        'Preparing List for Alarms# 9 and#11"Out In Attic"
        m_listStrInOutAtticText.AddRange(New String() {Language("PP_Out").ToString.ToUpper, Language("PP_Inside").ToString.ToUpper, Language("PP_Attic").ToString.ToUpper})
    End Sub

    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean
        ' Clearing the flag stops UpdateVariables from adding silo quantities after a transmit.
        m_boolUpdateSilo = False
        ' Every table copies its form values into its structure. FeedQuantityUpdate is copied but
        ' not transmitted. A table that throws is skipped, the rest are still sent, and the result
        ' is False if any table threw.
        Dim allSent As Boolean = True
        For Each tbl As SolnoLio.cTable In _RelatedObjects
            Try
                tbl.CopyData(DalnoMex.DataDirection.FormToStruct)
                If tbl.GetType.Name <> "FeedQuantityUpdate" Then
                    tbl.TransmitData(Primery, offset)
                End If
            Catch ex As Exception
                allSent = False
            End Try
        Next
        Return allSent
    End Function

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        If m_boolUpdateSilo Then
            For i = 0 To m_intNumberOfSilos - 1
                ' One value per silo, converted by WeightToView, goes in before the side-vent and
                ' feed-cycle values; a consumer reading by position depends on this order.
                VariablesList.Add(WeightToView(m_objFeedQuantityUpdate.Quantity(i), False))
            Next
        End If
        VariablesList.Add(m_objSys_StaticPressure.SideVent)
        VariablesList.Add(m_objSys_WaterAndFeed.FeedCycle)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim i As Integer
        Dim combo As DalnoMex.combo_def
        For i = 0 To combo_rows.Count - 1
            combo = combo_rows(i)
            ' Every combo row first gets a combo-box cell in the value column, before any option
            ' text is added.
            dg_display.CellPresentation(combo.grid_row, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        Next

        Dim relayCode As modConsts.Relays
        Dim lastOption As Integer
        Dim optionIndex As Integer
        Dim relayText As String
        For i = 0 To combo_rows.Count - 1
            combo = combo_rows(i)
            ' Reset for each combo row, so each relay list starts again from NONE.
            relayCode = modConsts.Relays.NONE
            lastOption = combo.nof_combo_rows
            ' The bound is inclusive, so nof_combo_rows + 1 options are added; for example 2 gives
            ' options 0, 1 and 2.
            For optionIndex = 0 To lastOption
                If combo.name = "RelayCode_" Then
                    If optionIndex > 0 Then
                        If relayCode = modConsts.Relays.NONE Then relayCode = modConsts.Relays.TUN_FAN1
                        dg_display.ComboCellList(combo.grid_row, 1) = GetRelayLanguageString(DalnoMex.Utilities.increase(relayCode))
                    Else
                        ' Option 0 always gets the text for relay code 0.
                        dg_display.ComboCellList(combo.grid_row, 1) = GetRelayLanguageString(0)
                    End If
                ElseIf combo.name = "FeedCycle" Then
                    ' Indices at or past NofFeedCycleOptions add nothing, so the list stops at the
                    ' options the feed table defines.
                    If optionIndex < m_objSys_WaterAndFeed.NofFeedCycleOptions Then
                        dg_display.ComboCellList(combo.grid_row, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(optionIndex)
                    End If
                ElseIf combo.name = "Sys_Light_Struct.Signal" Then
                    relayText = GetRelayLanguageString(DalnoMex.Utilities.increase(relayCode))
                    dg_display.ComboCellList(combo.grid_row, 1) = relayText
                    If relayCode - 1 = 0 Then relayCode = modConsts.Relays.LIGHT1
                ElseIf combo.name = "PP_ActiveFeedBin" Then
                    ' Reads by index, so nof_combo_rows must stay below the list's 3 or 5 entries.
                    dg_display.ComboCellList(combo.grid_row, 1) = m_strListActiveFeeder(optionIndex)
                ElseIf combo.name = "PP_Out_In" Then
                    ' The list has three entries, so nof_combo_rows must be at most 2.
                    dg_display.ComboCellList(combo.grid_row, 1) = m_listStrInOutAtticText(optionIndex)
                Else
                    ' The language key is the name followed by the index, for example "Mode" gives
                    ' "Mode0", "Mode1" and so on.
                    dg_display.ComboCellList(combo.grid_row, 1) = Language(combo.name & optionIndex)
                End If
            Next
        Next

        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next
        For i = 0 To Decimal_rows.Count - 1
            ' Shows one decimal place, so 12.34 is shown as 12.3.
            dg_display.CellFormat(CInt(Decimal_rows(i)), 1) = "{0:0.0}"
        Next
        ' Inclusive bound: with StartRowToLockCell 10 and 4 silos, rows 10 to 14 become read-only.
        For i = StartRowToLockCell To StartRowToLockCell + m_intNumberOfSilos
            dg_display.TheDataGrid.Rows(i).ReadOnly = True
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Five columns are held, but only the label and value columns are shown.
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' VentMode 0 selects the precision layout and any other value selects the standard layout;
        ' help text is built afterwards for either one.
        If VentMode = 0 Then
            UpdateDataGridPrecision(dg_table)
        Else
            UpdateDataGridVerStandard(dg_table)
        End If
        UpdateHelpArray(dg_table)
    End Sub
End Class
