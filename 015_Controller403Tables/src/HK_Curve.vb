' Holds the controller's curve table (command 82) as one record and shows it as a two-column,
' read-only grid of labels and current values. CopyData moves fields between the record buffer and
' m_structHK in a fixed order, and the vent mode decides whether the standard-mode fields take
' part. SetRowsAndColsNum sizes the grid from the vent mode and the ventilation options, and
' ConvertDataFromStructureToDataTable then fills it through the precision or the standard layout.
' A temperature of 10000 or a pressure of zero is shown as "----" instead of a value.
Imports DalnoMex
Imports SolnoLio
Imports SolnoLio.cPlatinumTable
Public Class HK_Curve
    Inherits cPlatinumTable
    ''' <summary>
    ''' HeatTemp and TunnelTemp use 10000 as their no-value marker on display, while MinLevel and
    ''' MaxLevel are shown as raw bytes.
    ''' </summary>
    Private Structure HK_CurvePrecision_Struct
        Dim HeatTemp As Short          ' Temperature to levels table
        Dim TunnelTemp As Short          ' Temperature to levels table
        Dim MinLevel As Byte         ' Vent levels
        Dim MaxLevel As Byte         ' Vent levels
    End Structure
    ''' <summary>
    ''' Exchanged and displayed only when the vent mode is Standard_Vent, and the ventilation
    ''' options then choose which of these appear in the grid.
    ''' </summary>
    Private Structure HK_CurveStandard_Struct
        Dim MinVentOn As Short
        Dim MinVentOff As Short
        Dim CurtainMin As Short
        Dim CurtainMax As Short
        Dim CurtainOpen As Short
        Dim CurtainClose As Short
    End Structure
    Private Structure HK_GeneralCurve_Struct
        Dim TargetTemp As Short 'Set Temperature - target temperature for the controller - both modes
        Dim LowAlarmTemp As Short 'both modes
        Dim HighAlarmTemp As Short 'both modes
        ''' <summary>
        ''' Display divides it by 1000, so a raw 1250 becomes 1.25 before conversion; being
        ''' unsigned, only zero passes the "&lt;= 0" no-value test.
        ''' </summary>
        Dim TargetPressure As UShort 'both modes - since version 2
        Dim Precision As HK_CurvePrecision_Struct
        Dim Standard As HK_CurveStandard_Struct
    End Structure

    Private m_structHK As HK_GeneralCurve_Struct
    Sub New()
        m_intTableCommandID = 82
        ' The size covers the whole structure, both mode sections included, whatever the vent
        ' mode.
        struct_size = DalnoMex.Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' The call order below is the record's field order, so adding or moving a field shifts
        ' every field after it.
        Dim data_len As Integer = 1
        ElementConverterA(conv_buf, m_structHK.TargetTemp, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.LowAlarmTemp, data_direction, data_len)

        ElementConverterA(conv_buf, m_structHK.HighAlarmTemp, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.TargetPressure, data_direction, data_len)

        ElementConverterA(conv_buf, m_structHK.Precision.HeatTemp, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.Precision.TunnelTemp, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.Precision.MinLevel, data_direction, data_len)
        ElementConverterA(conv_buf, m_structHK.Precision.MaxLevel, data_direction, data_len)

        ' Standard fields are exchanged only in Standard_Vent mode; in any other mode they keep
        ' whatever values they already hold.
        If Me.m_enumVentMode = VentMode.Standard_Vent Then
            ElementConverterA(conv_buf, m_structHK.Standard.MinVentOn, data_direction, data_len)
            ElementConverterA(conv_buf, m_structHK.Standard.MinVentOff, data_direction, data_len)
            ElementConverterA(conv_buf, m_structHK.Standard.CurtainMin, data_direction, data_len)
            ElementConverterA(conv_buf, m_structHK.Standard.CurtainMax, data_direction, data_len)
            ElementConverterA(conv_buf, m_structHK.Standard.CurtainOpen, data_direction, data_len)
            ElementConverterA(conv_buf, m_structHK.Standard.CurtainClose, data_direction, data_len)
        End If
    End Sub 'CopyData

    'Display the table's values on the screen
    Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 carries the labels under an empty header and column 1 the values under the
        ' translated "current" header; ReadOnly blocks editing.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Current")
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True  'Setup was successful
    End Function

    Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 10

        If Me.m_enumVentMode = VentMode.Standard_Vent Then
            ' Both halves require natural ventilation NO, which is the first branch of
            ' ConvertForStandard; it fills rows 0 to 7 only, so 8 rows are enough, e.g. minimum
            ' YES with natural NO.
            If ((Me.m_enumMinimumVentilation = YES_NO.NO) And (Me.m_enumNaturalVentilation = YES_NO.NO)) Or ((Me.m_enumMinimumVentilation = YES_NO.YES) And (Me.m_enumNaturalVentilation = YES_NO.NO)) Then
                Me.m_intTableTotalRows = 8
            End If
        End If
    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.m_enumVentMode = VentMode.Standard_Vent Then
            ConvertForStandard(dg_table)
        Else
            ConvertForPrecision(dg_table)
        End If
    End Sub 'ConvertDataFromStructureToDataTable
    ''' <summary>
    ''' Fills rows 0 to 4, 6, 8 and 9; rows 5 and 7 stay empty between the temperature, pressure and
    ''' level groups.
    ''' </summary>
    Private Sub ConvertForPrecision(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("HK_CurveTargetTemperature")
        dg_table(1, 0) = Language("HK_CurveHeatTemperature")
        dg_table(2, 0) = Language("HK_CurveTunnelTemperature")
        dg_table(3, 0) = Language("HK_CurveLowAlarmTemperature")
        dg_table(4, 0) = Language("HK_CurveHiAlarmTemperature")
        dg_table(6, 0) = Language("HK_CurveTargetPressure")
        dg_table(8, 0) = Language("MinLevel")
        dg_table(9, 0) = Language("MaxLevel")

        dg_table(0, 1) = Me.TempToView_Int(m_structHK.TargetTemp)

        ' A raw 10000 marks no reading and is shown as "----"; any other value goes through
        ' TempToView_Int.
        If m_structHK.Precision.HeatTemp = 10000 Then dg_table(1, 1) = "----" Else dg_table(1, 1) = Me.TempToView_Int(m_structHK.Precision.HeatTemp)
        If m_structHK.Precision.TunnelTemp = 10000 Then dg_table(2, 1) = "----" Else dg_table(2, 1) = Me.TempToView_Int(m_structHK.Precision.TunnelTemp)
        If m_structHK.LowAlarmTemp = 10000 Then dg_table(3, 1) = "----" Else dg_table(3, 1) = Me.TempToView_Int(m_structHK.LowAlarmTemp)
        If m_structHK.HighAlarmTemp = 10000 Then dg_table(4, 1) = "----" Else dg_table(4, 1) = Me.TempToView_Int(m_structHK.HighAlarmTemp)
        ' From table version 2 the pressure goes through PressureToView; older versions use
        ' Pressure_Convert against ZeroPressure with 2 as its third argument. IIf evaluates both
        ' branches, so the conversion runs even when the value is zero.
        If Table_Version >= 2 Then
            dg_table(6, 1) = IIf((m_structHK.TargetPressure <= 0), "----", PressureToView(m_structHK.TargetPressure / 1000))
        Else
            dg_table(6, 1) = IIf((m_structHK.TargetPressure <= 0), "----", Pressure_Convert((m_structHK.TargetPressure / 1000), ZeroPressure, 2))
        End If

        dg_table(8, 1) = m_structHK.Precision.MinLevel
        dg_table(9, 1) = m_structHK.Precision.MaxLevel
    End Sub
    ''' <summary>
    ''' Common rows are 0 to 2 and 4; the ventilation options then fill rows 6 and 7, and rows 8 and
    ''' 9 when natural ventilation is YES, with the standard values shown raw.
    ''' </summary>
    Private Sub ConvertForStandard(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("HK_CurveSetTemperature")
        dg_table(1, 0) = Language("HK_CurveLowAlarmTemperature")
        dg_table(2, 0) = Language("HK_CurveHiAlarmTemperature")
        dg_table(4, 0) = Language("HK_CurveTargetPressure")

        ' Natural NO shows min-vent on/off; natural only shows curtain open, close, min and max;
        ' both YES shows min-vent on/off plus curtain min and max.
        If ((Me.m_enumMinimumVentilation = YES_NO.NO) And (Me.m_enumNaturalVentilation = YES_NO.NO)) Or ((Me.m_enumMinimumVentilation = YES_NO.YES) And (Me.m_enumNaturalVentilation = YES_NO.NO)) Then
            dg_table(6, 0) = Language("HK_CurveMinVentOn")
            dg_table(7, 0) = Language("HK_CurveMinVentOff")
            dg_table(6, 1) = m_structHK.Standard.MinVentOn
            dg_table(7, 1) = m_structHK.Standard.MinVentOff
        ElseIf (Me.m_enumMinimumVentilation = YES_NO.NO) And (Me.m_enumNaturalVentilation = YES_NO.YES) Then
            dg_table(6, 0) = Language("HK_CurveCurtainOpen")
            dg_table(7, 0) = Language("HK_CurveCurtainClose")
            dg_table(8, 0) = Language("HK_CurveCurtainMin")
            dg_table(9, 0) = Language("HK_CurveCurtainMax")
            dg_table(6, 1) = m_structHK.Standard.CurtainOpen
            dg_table(7, 1) = m_structHK.Standard.CurtainClose
            dg_table(8, 1) = m_structHK.Standard.CurtainMin
            dg_table(9, 1) = m_structHK.Standard.CurtainMax
        ElseIf (Me.m_enumMinimumVentilation = YES_NO.YES) And (Me.m_enumNaturalVentilation = YES_NO.YES) Then
            dg_table(6, 0) = Language("HK_CurveMinVentOn")
            dg_table(7, 0) = Language("HK_CurveMinVentOff")
            dg_table(6, 1) = m_structHK.Standard.MinVentOn
            dg_table(7, 1) = m_structHK.Standard.MinVentOff
            dg_table(8, 0) = Language("HK_CurveCurtainMin")
            dg_table(9, 0) = Language("HK_CurveCurtainMax")
            dg_table(8, 1) = m_structHK.Standard.CurtainMin
            dg_table(9, 1) = m_structHK.Standard.CurtainMax
        End If


        dg_table(0, 1) = Me.TempToView_Int(m_structHK.TargetTemp)
        If m_structHK.LowAlarmTemp = 10000 Then dg_table(1, 1) = "----" Else dg_table(1, 1) = Me.TempToView_Int(m_structHK.LowAlarmTemp)
        If m_structHK.HighAlarmTemp = 10000 Then dg_table(2, 1) = "----" Else dg_table(2, 1) = Me.TempToView_Int(m_structHK.HighAlarmTemp)

        ' Older table versions show the raw value divided by 1000, e.g. 1250 as 1.25; for version
        ' 2 and later the next lines overwrite it through PressureToView.
        dg_table(4, 1) = IIf((m_structHK.TargetPressure <= 0), "----", m_structHK.TargetPressure / 1000)
        If Me.Table_Version >= 2 Then
            dg_table(4, 1) = IIf((m_structHK.TargetPressure <= 0), "----", PressureToView(m_structHK.TargetPressure / 1000))
        End If

    End Sub
End Class
