' Defines four read-only hot-key screens, each a HotKeys subclass that shows a snapshot of
' controller state: temperatures and humidity, curve targets, curtain and vent positions, and
' bird-scale and feed-bin readings. Each screen follows the same pattern: SetRowsAndColsNum fixes
' the table size, PrepareGridForDisplay sets alignment, headers and read-only mode, and
' ConvertDataFromStructureToDataTable writes translated labels and current values into
' dg_table.Cell(row, column). The values come from _Setup, _MainScreen and other shared values.
' HK_CurveStatus and HK_CurtainPosition change layout with _Setup.VentMode, and HK_BirdScales
' changes layout with the scale mode of its GlobalSetting. HK_CurveStatus and HK_BirdScales pick
' their ZeroPressure or GlobalSetting out of the related objects by type name in InitializeTable,
' and their later methods dereference that field.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Two-column screen where column 0 holds translated labels and column 1 the live readings, with
''' rows 2, 5 and 10 left as blank spacers between the groups.
''' </summary>
Public Class HK_TempAndHumidity
    Inherits HotKeys

    ''' <summary>
    ''' Both header captions are cleared, so the grid shows no column titles, and only the value
    ''' column is centred.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Thirteen rows cover the highest row index, 12, written in
        ' ConvertDataFromStructureToDataTable.
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 13
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table.Cell(0, 0, ) = Language("HK_TempAndRHAvgTemperature")
        dg_table.Cell(1, 0, ) = Language("HK_TempAndRHOutTemperature")
        dg_table.Cell(2, 0, ) = ""
        dg_table.Cell(3, 0, ) = Language("HK_TempAndRHTunnelTemperature")
        dg_table.Cell(4, 0, ) = Language("HK_TempAndRHWindChillTemperature")
        dg_table.Cell(5, 0, ) = ""
        dg_table.Cell(6, 0, ) = Language("HK_TempAndRHFullHouseTemperature")
        dg_table.Cell(7, 0, ) = Language("HK_TempAndRH1stBroodTemperature")
        dg_table.Cell(8, 0, ) = Language("HK_TempAndRH2ndBroodTemperature")
        dg_table.Cell(9, 0, ) = Language("HK_TempAndRH3rdBroodTemperature")
        dg_table.Cell(10, 0, ) = ""
        dg_table.Cell(10, 1, ) = ""
        dg_table.Cell(11, 0, ) = Language("HK_TempAndRHInsideRH")
        dg_table.Cell(12, 0, ) = Language("HK_TempAndRHOutsideRH")

        dg_table.Cell(0, 1, ) = _MainScreen.AvrageTemperature
        dg_table.Cell(1, 1, ) = _MainScreen.OutsideTemperature
        dg_table.Cell(3, 1, ) = _MainScreen.TunnelTemperature
        dg_table.Cell(4, 1, ) = _MainScreen.WindChildTemperature
        ' Brood rows 6 to 9 first get a placeholder, and the next loop overwrites one row per
        ' configured zone; for example, GrowingZones = 2 sets rows 6 and 7 and leaves rows 8 and 9
        ' showing "----".
        For i As Integer = 6 To 9
            dg_table.Cell(i, 1, ) = "----"
        Next

        For j As Integer = 0 To _Setup.GrowingZones - 1
            dg_table.Cell(j + 6, 1, ) = TempToView_Int(BroodTemp(j))
        Next

        ' Humidity sensor 0 feeds the inside RH row and sensor 1 the outside RH row, matching the
        ' labels on rows 11 and 12.
        dg_table.Cell(11, 1, ) = _MainScreen.HumiditySensorsValue(0)
        dg_table.Cell(12, 1, ) = _MainScreen.HumiditySensorsValue(1)
    End Sub
End Class

Public Class HK_CurveStatus
    Inherits HotKeys

    ''' <summary>
    ''' Set from the related objects in InitializeTable and left Nothing if none of them has the
    ''' type name ZeroPressure, while both update routines read its offset for the pressure row.
    ''' </summary>
    Dim _ZeroPressure As ZeroPressure

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Matching is by runtime type name only, so a later object with the same type name
        ' replaces an earlier one.
        For j As Integer = 0 To _RelatedObjects.Count - 1
            Dim ObjectName = _RelatedObjects(j).GetType.Name
            Select Case ObjectName
                Case "ZeroPressure"
                    _ZeroPressure = _RelatedObjects(j)
            End Select
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Current")
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' S mode (1) gets 10 rows with natural vent and 8 without, and any other mode value gets
        ' 10 rows.
        If _Setup.VentMode = 1 Then 'S
            If _Setup.NaturalVent = 1 Then
                m_intTableTotalRows = 10
            Else
                m_intTableTotalRows = 8
            End If
        Else 'P
            m_intTableTotalRows = 10
        End If
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Only mode 0 takes the P layout, and every other value takes the S layout.
        If _Setup.VentMode = 0 Then 'P
            UpdateDataGridP(dg_table)
        Else
            UpdateDataGridS(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' P layout puts the curve temperatures on rows 0 to 4, pressure on row 6 and levels on rows 8
    ''' and 9, with rows 5 and 7 as spacers whose value cells are explicitly blanked.
    ''' </summary>
    Private Sub UpdateDataGridP(ByRef dg_table As datagridTable)
        dg_table.Cell(0, 0, ) = Language("HK_CurveTargetTemperature")
        dg_table.Cell(1, 0, ) = Language("HK_CurveHeatTemperature")
        dg_table.Cell(2, 0, ) = Language("HK_CurveTunnelTemperature")
        dg_table.Cell(3, 0, ) = Language("HK_CurveLowAlarmTemperature")
        dg_table.Cell(4, 0, ) = Language("HK_CurveHiAlarmTemperature")
        dg_table.Cell(6, 0, ) = Language("HK_CurveTargetPressure")
        dg_table.Cell(8, 0, ) = Language("MinLevel")
        dg_table.Cell(9, 0, ) = Language("MaxLevel")


        dg_table.Cell(0, 1, ) = _MainScreen.Set_Temperature
        dg_table.Cell(1, 1, ) = TempToView_Int(PreHeatTemp)
        dg_table.Cell(2, 1, ) = TempToView_Int(PreTunnelTemp)
        dg_table.Cell(3, 1, ) = TempToView_Int(LowAlarm)
        dg_table.Cell(4, 1, ) = TempToView_Int(HighAlarm)
        dg_table.Cell(5, 1, ) = ""
        ' Target pressure is passed to Pressure_Convert together with the zero-pressure offset of
        ' the related ZeroPressure object and the argument 2.
        dg_table.Cell(6, 1, ) = Pressure_Convert(_MainScreen.TargetPressure, _ZeroPressure.Zero_Pressure, 2)
        dg_table.Cell(7, 1, ) = ""
        dg_table.Cell(8, 1, ) = PreMinLevel
        dg_table.Cell(9, 1, ) = PreMaxLevel
    End Sub

    ''' <summary>
    ''' S layout puts the pressure on row 4 and the minimum-vent or curtain settings on rows 6 to 9,
    ''' with rows 3 and 5 as spacers.
    ''' </summary>
    Private Sub UpdateDataGridS(ByRef dg_table As datagridTable)
        dg_table.Cell(0, 0, ) = Language("HK_CurveSetTemperature")
        dg_table.Cell(1, 0, ) = Language("HK_CurveLowAlarmTemperature")
        dg_table.Cell(2, 0, ) = Language("HK_CurveHiAlarmTemperature")
        dg_table.Cell(4, 0, ) = Language("HK_CurveTargetPressure")
        dg_table.Cell(6, 0, ) = Language("HK_CurveMinVentOn")
        dg_table.Cell(7, 0, ) = Language("HK_CurveMinVentOff")
        ' Rows 6 and 7 show MinVent(0) and MinVent(1) either way, and only their labels switch to
        ' curtain open and close when minimum ventilation is No.
        If _Setup.MinimumVentilation = YES_NO.No Then
            dg_table.Cell(6, 0, ) = Language("HK_CurveCurtainOpen")
            dg_table.Cell(7, 0, ) = Language("HK_CurveCurtainClose")
        End If
        dg_table.Cell(8, 0, ) = Language("HK_CurveCurtainMin")
        dg_table.Cell(9, 0, ) = Language("HK_CurveCurtainMax")

        dg_table.Cell(0, 1, ) = _MainScreen.Set_Temperature
        dg_table.Cell(1, 1, ) = TempToView_Int(LowAlarm)
        dg_table.Cell(2, 1, ) = TempToView_Int(HighAlarm)
        dg_table.Cell(3, 1, ) = ""
        dg_table.Cell(4, 1, ) = Pressure_Convert(_MainScreen.Target_Pressure, _ZeroPressure.Zero_Pressure, 2)
        dg_table.Cell(5, 1, ) = ""
        dg_table.Cell(6, 1, ) = MinVent(0)
        dg_table.Cell(7, 1, ) = MinVent(1)
        ' MinVent(2) and MinVent(3) are shown as percentages by appending "%", so 35 becomes
        ' "35%".
        dg_table.Cell(8, 1, ) = MinVent(2) & "%"
        dg_table.Cell(9, 1, ) = MinVent(3) & "%"
    End Sub

    ''' <summary>
    ''' Left empty, and this screen's grid is made read-only in PrepareGridForDisplay.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class


''' <summary>
''' Four columns hold the label, target, measured position and step, with one row per curtain or
''' vent.
''' </summary>
Public Class HK_CurtainPosition
    Inherits HotKeys

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("HK_CurtainTargetHeader")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("HK_CurtainPositionHeader")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("HK_CurtainStepHeader")

        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        Return True
    End Function

    Public Sub New()
        ' Headers are shown because this screen's target, position and step captions are set on
        ' the column headers.
        _ShowColumnsHeader = True
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        ' Both vent modes size the table the same way, adding a ninth attic row only when more
        ' than seven curtain positions are reported, and for a mode other than 0 or 1 the row
        ' count is left unchanged.
        If _Setup.VentMode = 0 Then 'P
            If _MainScreen.Curtains.Length > 7 Then
                m_intTableTotalRows = 9
            Else
                m_intTableTotalRows = 8
            End If
        ElseIf _Setup.VentMode = 1 Then    'S
            If _MainScreen.Curtains.Length > 7 Then
                m_intTableTotalRows = 9
            Else
                m_intTableTotalRows = 8
            End If
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim h As Integer
        For h = 0 To 3
            ' & binds more loosely than +, so h + 1 is computed first, and h = 0 yields the label
            ' followed by " 1".
            dg_table.Cell(h, 0, ) = Language("PP_Curtain") & " " & h + 1
        Next

        dg_table.Cell(4, 0, ) = Language("PP_PRESSURE_tunnel")


        dg_table.Cell(6, 0, ) = Language("FirstVent")


        ' Rows 0 to 4, the four curtains plus the tunnel, take their target from Curtain(h, 0) at
        ' one decimal, so 42.37 shows as "42.4", and their step from Curtain(h, 1) unformatted.
        For h = 0 To 4
            dg_table.Cell(h, 1, ) = String.Format("{0:0.0}", Me.Curtain(h, 0))
            dg_table.Cell(h, 3, ) = Me.Curtain(h, 1)
        Next

        ' Measured positions come from _MainScreen.Curtains indices 0 to 4, and index 5 is read
        ' below, so the array needs at least six elements.
        For h = 0 To 4
            dg_table.Cell(h, 2, ) = String.Format("{0:0.0}", _MainScreen.Curtains(h))
        Next
        dg_table.Cell(5, 1, ) = ""
        dg_table.Cell(5, 3, ) = ""

        ' The first-vent position is index 5 in both modes, but its step is filled only in P mode.
        dg_table.Cell(6, 2, ) = String.Format("{0:0.0}", _MainScreen.Curtains(5))
        ' P mode has a second vent at index 6, so the attic moves to index 7, while S mode takes
        ' the attic from index 6, and the attic row never gets a target or step.
        If _Setup.VentMode = 0 Then
            dg_table.Cell(6, 3, ) = Me.Curtain(5, 1)
            dg_table.Cell(7, 0, ) = Language("SecondVent")
            dg_table.Cell(7, 2, ) = String.Format("{0:0.0}", _MainScreen.Curtains(6))
            dg_table.Cell(7, 3, ) = Me.Curtain(6, 1)
            If _MainScreen.Curtains.Length > 7 Then
                dg_table.Cell(8, 0, ) = Language("Sys_Param_Attic_Header")
                dg_table.Cell(8, 2, ) = String.Format("{0:0.0}", _MainScreen.Curtains(7))
            End If


        Else
            If _MainScreen.Curtains.Length > 7 Then
                dg_table.Cell(8, 0, ) = Language("Sys_Param_Attic_Header")
                dg_table.Cell(8, 2, ) = String.Format("{0:0.0}", _MainScreen.Curtains(6))

            End If
        End If
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)


    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub


End Class


Public Class HK_BirdScales
    Inherits HotKeys
    Dim _GlobalSetting As GlobalSetting
    ''' <summary>
    ''' Starts as a new empty Form until SetForm supplies the hosting form, and DisplayDownGrid
    ''' looks controls up in it by name.
    ''' </summary>
    Dim hot_key_form As New Form

    Public Property SetForm() As Form
        Get
            Return hot_key_form
        End Get
        Set(ByVal value As Form)
            hot_key_form = value
        End Set
    End Property


    Dim lbl As New Label
    Dim grid As New DataGridView
    Dim _useHotkeyFlag As Boolean = True
    Dim doggrid As New DataGridView

    Public Sub New()
        ' Column headers are hidden, and rows 0 and 6 of the grid serve as blue header rows
        ' instead.
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For j As Integer = 0 To _RelatedObjects.Count - 1
            Dim ObjectName = _RelatedObjects(j).GetType.Name
            Select Case ObjectName
                Case "GlobalSetting"
                    _GlobalSetting = _RelatedObjects(j)
            End Select
        Next

        ' The upper info label of this screen is fixed to the feed-bin caption.
        m_strUpperInfoLabelText = Language("PP_FeedBin")
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Both loops run to m_intTableTotalColumns, so SetRowsAndColsNum must already have set it
        ' to 5, or no column gets aligned or recoloured.
        For z As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(z) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True
        ' DataGridView indexing is (column, row), unlike dg_table.Cell(row, column), and the
        ' corner cell gets a caption only in single scale mode.
        If _GlobalSetting.ScaleMode = ScaleMode.single Then
            dg_display.TheDataGrid(0, 0).Value = Language("Menu_Item_4")
        Else
            dg_display.TheDataGrid(0, 0).Value = ""
        End If

        dg_display.TheDataGrid(1, 0).Value = Language("HK_ScalesAndFeedAvg")
        dg_display.TheDataGrid(2, 0).Value = Language("HK_ScalesAndFeedRef")
        dg_display.TheDataGrid(3, 0).Value = Language("HK_ScalesAndFeedLast")
        dg_display.TheDataGrid(4, 0).Value = Language("HK_ScalesAndFeedNo")


        ' Row 6 is the second header row, for the feed-bin section that UpdateFeedBin fills on
        ' rows 7 and 8.
        dg_display.TheDataGrid(0, 6).Value = Language("PP_FeedBin")
        dg_display.TheDataGrid(1, 6).Value = Language("PP_Status")
        dg_display.TheDataGrid(2, 6).Value = Language("PP_Weight")
        dg_display.TheDataGrid(3, 6).Value = Language("HK_ScalesAndFeedA2D")
        dg_display.TheDataGrid(4, 6).Value = Language("HK_ScalesAndFeedZero")

        dg_display.RowColor(0) = Color.Blue
        dg_display.RowColor(6) = Color.Blue

        For z As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid(z, 0).Style.ForeColor = Color.White
            dg_display.TheDataGrid(z, 6).Style.ForeColor = Color.White
        Next

        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        DisplayDownGrid()
        Return True
    End Function

    Private Sub DisplayDownGrid()
        ' Controls(name) yields Nothing when the form has no control with that name, and lbl then
        ' becomes Nothing.
        lbl = CType(hot_key_form.Controls("Label2"), Label)

    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        ' Nine rows hold header 0, scale rows 1 to 3, blank rows 4 and 5, header 6 and bin rows 7
        ' and 8.
        m_intTableTotalColumns = 5
        m_intTableTotalRows = 9
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If _GlobalSetting.ScaleMode = ScaleMode.single Then
            UpdateDataGridS(dg_table)
        Else
            UpdateDataGridM(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridS(ByRef dg_table As datagridTable)
        Dim fer As String = ""
        Dim i As Integer
        dg_table.Cell(1, 0, ) = "1"
        dg_table.Cell(2, 0, ) = "2"
        dg_table.Cell(3, 0, ) = Language("HK_ScalesAndFeedAvg")
        ' fer gives three decimals for kilograms and two for pounds, and for any other unit it
        ' stays empty, so String.Format returns an empty string and those cells come out blank.
        If weight_unit = WeightUnits.kg Then fer = "{0:0.000}"
        If weight_unit = WeightUnits.lb Then fer = "{0:0.00}"
        For i = 0 To 2
            ' Raw values are divided by 1000 before conversion, so 2450 becomes 2.45 before
            ' WeightToViewNoFormat.
            dg_table.Cell(i + 1, 1, ) = String.Format(fer, WeightToViewNoFormat(BirdAverage(i) / 1000))
            ' The last weights of scales 1 and 2 always use three decimals, and only the average
            ' row (i = 2) follows the unit format.
            If i < 2 Then dg_table.Cell(i + 1, 3, ) = String.Format("{0:0.000}", WeightToViewNoFormat(BirdLast(i) / 1000)) Else dg_table.Cell(i + 1, 3, ) = String.Format(fer, WeightToViewNoFormat(BirdLast(i) / 1000))
            dg_table.Cell(i + 1, 4, ) = BirdCount(i)
        Next

        ' Only the two scale rows get a reference weight, and the reference cell of the average
        ' row is not written.
        For i = 0 To 1
            dg_table.Cell(i + 1, 2, ) = String.Format(fer, WeightToViewNoFormat(BirdRef(i) / 1000))
        Next

        UpdateFeedBin(dg_table)

    End Sub

    ''' <summary>
    ''' Multi mode labels rows 1 and 2 female and male and uses WeightToView with False, applying
    ''' the unit format to every cell, including the last-weight column.
    ''' </summary>
    Private Sub UpdateDataGridM(ByRef dg_table As datagridTable)
        Dim fer As String = ""
        Dim i As Integer

        dg_table.Cell(1, 0, ) = Language("PP_BIRD_INVENTORY_female")
        dg_table.Cell(2, 0, ) = Language("PP_BIRD_INVENTORY_male")
        dg_table.Cell(3, 0, ) = Language("HK_ScalesAndFeedAvg")

        If weight_unit = WeightUnits.kg Then fer = "{0:0.000}"
        If weight_unit = WeightUnits.lb Then fer = "{0:0.00}"


        For i = 0 To 2
            dg_table.Cell(i + 1, 1, ) = String.Format(fer, WeightToView(BirdAverage(i) / 1000, False))
            dg_table.Cell(i + 1, 3, ) = String.Format(fer, WeightToView(BirdLast(i) / 1000, False))
            dg_table.Cell(i + 1, 4, ) = BirdCount(i)
        Next

        For i = 0 To 1
            dg_table.Cell(i + 1, 2, ) = String.Format(fer, WeightToView(BirdRef(i) / 1000, False))
        Next

        UpdateFeedBin(dg_table)

    End Sub

    Private Sub UpdateFeedBin(ByRef dg_table As datagridTable)
        For k = 0 To 1
            ' Bins are numbered 1 and 2 on rows 7 and 8.
            dg_table.Cell(7 + k, 0, ) = k + 1
            ' SiloStatus(k) is parsed into a SiloStatusHk member, and that member's name is the
            ' language key for the status text.
            dg_table.Cell(7 + k, 1, ) = Language([Enum].Parse(GetType(SiloStatusHk), SiloStatus(k)).ToString)
            ' The converted weight is cast to Single and rounded to a whole number by "{0:0}", so
            ' 1234.6 shows as "1235".
            dg_table.Cell(7 + k, 2, ) = String.Format("{0:0}", CSng(WeightToView(SiloWeight(k), False)))
            dg_table.Cell(7 + k, 3, ) = SiloA2D(k)
            dg_table.Cell(7 + k, 4, ) = SiloZero(k)
        Next
    End Sub

End Class
