' Translates one controller table between a raw record buffer and a two-column read-only grid,
' where column 0 holds localized labels and column 1 holds values. The record layout depends on
' the memory version: there are three ranges, and the newest range uses a structure with an extra
' tunnel alarm field. Standard vent mode adds a block of vent and curtain fields. CopyData moves
' the fields between conv_buf and the structure for the current version range, and the three
' Convert routines render that same structure. SetRowsAndColsNum must report enough rows for
' whichever renderer ConvertDataFromStructureToDataTable will pick. All of these choices read the
' inherited version, vent mode, controller type and natural-ventilation settings, so those
' settings must not change between copying and rendering.
Imports DalnoMex

Public Class HK_Curve
    Inherits cPlatinumProTable

#Region "Constructor"
    ''' <summary>
    ''' Picks the table command ID from the version passed in: V3_22 or later gets 301 and anything
    ''' earlier gets 82. The argument is used only for this choice; every other method branches on
    ''' m_intMemoryVersion instead.
    ''' </summary>
    Public Sub New(ByVal memory_version As DalnoMex.Memory_Version)

        ' Example: a V3_15 controller fails this test and gets 82, while a V3_22 controller gets
        ' 301.
        If memory_version >= Memory_Version.V3_22 Then
            m_intTableCommandID = 301
        Else
            m_intTableCommandID = 82
        End If
    End Sub

#End Region

#Region "local structures"

    ''' <summary>
    ''' Field set for versions V1_18 through V3_15. CopyData fills it, and the older branches of the
    ''' three Convert routines read it.
    ''' </summary>
    Private Structure HK_GeneralCurve_Struct
        Public TargetTemp As Int16
        Public LowAlarmTemp As Int16
        Public HighAlarmTemp As Int16
        Public TargetPressure As UInt16
        Public Precision As HK_CurvePrecision_Struct
        Public Standard As HK_CurveStandard_Struct
    End Structure

    ''' <summary>
    ''' Field set for versions after V3_15. It is the older set with TunnelAlarmTemp inserted after
    ''' HighAlarmTemp, and that position is also where CopyData transfers it in the buffer.
    ''' </summary>
    Private Structure HK_GeneralCurve_StructNew
        Public TargetTemp As Int16
        Public LowAlarmTemp As Int16
        Public HighAlarmTemp As Int16
        Public TunnelAlarmTemp As Int16
        Public TargetPressure As UInt16
        Public Precision As HK_CurvePrecision_Struct
        Public Standard As HK_CurveStandard_Struct
    End Structure

    ''' <summary>
    ''' FloorHeat_1 and FloorHeat_2 are transferred only from V3_13 on. In V1_18 through V3_12 they
    ''' keep whatever value they already held.
    ''' </summary>
    Private Structure HK_CurvePrecision_Struct
        Public HeatTemp As Int16
        Public TunnelTemp As Int16
        Public FloorHeat_1 As Int16
        Public FloorHeat_2 As Int16
        Public MinLevel As Byte
        Public MaxLevel As Byte
    End Structure

    ''' <summary>
    ''' These fields are transferred only in STD_VENT mode. Only MinVentOn, MinVentOff and, in the
    ''' newest layout, CurtainMin and CurtainMax are ever displayed.
    ''' </summary>
    Private Structure HK_CurveStandard_Struct
        Public MinVentOn As Int16
        Public MinVentOff As Int16
        Public CurtainMin As Int16
        Public CurtainMax As Int16
        Public CurtainOpen As Int16
        Public CurtainClose As Int16
    End Structure

#End Region

#Region "variables"

    ''' <summary>
    ''' Holds the decoded record for V1_18 through V3_15. It persists between CopyData and the
    ''' Convert calls.
    ''' </summary>
    Private m_structHK As HK_GeneralCurve_Struct
    ''' <summary>
    ''' Holds the decoded record for versions after V3_15. It is untouched when an older version is
    ''' active.
    ''' </summary>
    Private m_structHK_New As HK_GeneralCurve_StructNew

#End Region

#Region "General Functions"
    ''' <summary>
    ''' Sets the record size to the byte size of the structure used by the current version range.
    ''' This uses the same V3_15 boundary that CopyData and the renderers use to choose between
    ''' m_structHK and m_structHK_New.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        ' The base initialization runs before the version switch below reads m_intMemoryVersion.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Select Case m_intMemoryVersion
            ' This range covers both older CopyData layouts, V1_18 to V3_12 and V3_13 to V3_15,
            ' because both are stored in m_structHK.
            Case DalnoMex.Memory_Version.V1_18 To DalnoMex.Memory_Version.V3_15
                ' The size is taken from the whole structure, independent of vent mode and of
                ' which fields CopyData moves for this version.
                struct_size = Utilities.sizeof(m_structHK)

            Case Else
                struct_size = Utilities.sizeof(m_structHK_New)
        End Select

        ' The record size is set equal to struct_size, so m_intRecordSize always matches the
        ' structure chosen above.
        m_intRecordSize = struct_size
    End Sub

    ''' <summary>
    ''' Moves each field between conv_buf and the current structure, in the direction given by
    ''' data_direction. The fields are taken in sequence starting at buffer index 1, so the call
    ''' order is the record layout. Inserting, removing or swapping a call shifts every later field
    ''' for that version.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim data_index As Int32


        ' Buffer positions start at 1, not 0.
        data_index = 1
        Select Case m_intMemoryVersion

            ' Oldest layout: TargetTemp, LowAlarmTemp, HighAlarmTemp, TargetPressure, HeatTemp,
            ' TunnelTemp, MinLevel, MaxLevel. It has no floor heat fields.
            Case DalnoMex.Memory_Version.V1_18 To DalnoMex.Memory_Version.V3_12
                Utilities.ElementConverterA(conv_buf, m_structHK.TargetTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.LowAlarmTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.HighAlarmTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.TargetPressure, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.HeatTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.TunnelTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.MinLevel, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.MaxLevel, data_direction, data_index)

                ' In any mode other than STD_VENT the record ends after MaxLevel, and the Standard
                ' fields are neither read nor written.
                If (m_enumVentMode = VentMode.STD_VENT) Then
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.MinVentOn, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.MinVentOff, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.CurtainMin, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.CurtainMax, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.CurtainOpen, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.CurtainClose, data_direction, data_index)
                End If

            ' Same as the oldest layout, except that FloorHeat_1 and FloorHeat_2 sit between
            ' TunnelTemp and MinLevel.
            Case DalnoMex.Memory_Version.V3_13 To DalnoMex.Memory_Version.V3_15
                Utilities.ElementConverterA(conv_buf, m_structHK.TargetTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.LowAlarmTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.HighAlarmTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.TargetPressure, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.HeatTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.TunnelTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.FloorHeat_1, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.FloorHeat_2, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.MinLevel, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK.Precision.MaxLevel, data_direction, data_index)

                If (m_enumVentMode = VentMode.STD_VENT) Then
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.MinVentOn, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.MinVentOff, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.CurtainMin, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.CurtainMax, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.CurtainOpen, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK.Standard.CurtainClose, data_direction, data_index)
                End If

            ' Newest layout in m_structHK_New. TunnelAlarmTemp comes right after HighAlarmTemp,
            ' which moves TargetPressure and everything after it one field later than in V3_13 to
            ' V3_15.
            Case Else
                Utilities.ElementConverterA(conv_buf, m_structHK_New.TargetTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.LowAlarmTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.HighAlarmTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.TunnelAlarmTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.TargetPressure, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.Precision.HeatTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.Precision.TunnelTemp, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.Precision.FloorHeat_1, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.Precision.FloorHeat_2, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.Precision.MinLevel, data_direction, data_index)
                Utilities.ElementConverterA(conv_buf, m_structHK_New.Precision.MaxLevel, data_direction, data_index)

                ' The same six Standard fields, in the same order, are appended only in STD_VENT
                ' mode.
                If (m_enumVentMode = VentMode.STD_VENT) Then
                    Utilities.ElementConverterA(conv_buf, m_structHK_New.Standard.MinVentOn, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK_New.Standard.MinVentOff, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK_New.Standard.CurtainMin, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK_New.Standard.CurtainMax, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK_New.Standard.CurtainOpen, data_direction, data_index)
                    Utilities.ElementConverterA(conv_buf, m_structHK_New.Standard.CurtainClose, data_direction, data_index)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Makes the grid read-only and centres the value column. It leaves the label column header
    ''' blank and titles the value column with the localized current-value text. It always returns
    ''' True.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Current")
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        Return True
    End Function

    ''' <summary>
    ''' The row count must be at least one more than the highest row index the selected Convert
    ''' routine writes, or those writes fall outside the table. The 2 columns are the label column
    ''' and the value column.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2

        'non environmental table
        If (m_enumVentMode = VentMode.STD_VENT) Then
            ' ConvertForStandard writes rows 0 to 7, and in the newest layout it writes curtain
            ' rows 8 and 9 when natural ventilation is YES. That is why the count is 10 here and 8
            ' otherwise.
            If (m_enumNaturalVentilation = YES_NO.YES) Then
                m_intTableTotalRows = 10
            Else
                m_intTableTotalRows = 8
            End If
        Else
            ' Outside STD_VENT mode the renderer is ConvertForPig for the two PIG_WITH_SENSOR
            ' types and ConvertForPrecision for every other type, so the count follows both the
            ' version and the type.
            Select Case m_intMemoryVersion
                Case DalnoMex.Memory_Version.V1_18 To DalnoMex.Memory_Version.V3_12
                    ' Both renderers write rows 0 to 9 in this range, for every controller type.
                    m_intTableTotalRows = 10

                Case DalnoMex.Memory_Version.V3_13 To DalnoMex.Memory_Version.V3_15

                    '#############################################################################
                    'NOTE: this change is because K20 has different packages and Intercoolers
                    Select Case m_enumPlatinumType
                        Case ControllerType.PIG_WITH_SENSOR, ControllerType.PIG_WITH_SENSOR_500
                            ' ConvertForPig writes rows 0 to 11 here, because its two floor heat
                            ' rows push the later rows down by two.
                            m_intTableTotalRows = 12
                        Case Else
                            ' ConvertForPrecision writes rows 0 to 9 in this range.
                            m_intTableTotalRows = 10
                    End Select

                Case Else
                    Select Case m_enumPlatinumType
                        Case ControllerType.PIG_WITH_SENSOR, ControllerType.PIG_WITH_SENSOR_500
                            ' ConvertForPig's newest layout writes rows 0 to 12, which adds a
                            ' tunnel alarm row to the 12 above.
                            m_intTableTotalRows = 13
                        Case Else
                            ' ConvertForPrecision's newest layout writes rows 0 to 10.
                            m_intTableTotalRows = 11
                    End Select
            End Select
        End If

    End Sub

    ''' <summary>
    ''' STD_VENT mode is checked first, so a PIG_WITH_SENSOR controller in standard mode gets the
    ''' standard rendering. This must stay in step with the branch order in SetRowsAndColsNum.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If (m_enumVentMode = VentMode.STD_VENT) Then
            ConvertForStandard(dg_table)
        Else
            Select Case m_enumPlatinumType
                Case ControllerType.PIG_WITH_SENSOR, ControllerType.PIG_WITH_SENSOR_500
                    ConvertForPig(dg_table)
                Case Else
                    ConvertForPrecision(dg_table)
            End Select
        End If
    End Sub

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Fills the table for non-standard, non-pig controllers. The first subscript is the row and
    ''' the second is the column. Column 0 receives labels in a first pass, and lines_num is then
    ''' incremented to 1 so the second pass writes values to column 1.
    ''' </summary>
    Private Sub ConvertForPrecision(ByRef dg_table As datagridTable)

        Dim lines_num As Int32

        Select Case m_intMemoryVersion
            Case Memory_Version.V1_18 To Memory_Version.V3_12
                lines_num = 0

                dg_table(0, lines_num) = Language("HK_CurveTargetTemperature")
                dg_table(1, lines_num) = Language("HK_CurveHeatTemperature")
                dg_table(2, lines_num) = Language("HK_CurveTunnelTemperature")
                dg_table(3, lines_num) = Language("HK_CurveLowAlarmTemperature")
                dg_table(4, lines_num) = Language("HK_CurveHiAlarmTemperature")
                ' Rows 5 and 7 are left unwritten in this layout, so they show as blank rows
                ' between the groups.
                dg_table(6, lines_num) = Language("HK_CurveTargetPressure")
                dg_table(8, lines_num) = Language("MinLevel")
                dg_table(9, lines_num) = Language("MaxLevel")

                lines_num += 1

                dg_table(0, lines_num) = TempToView_Int(m_structHK.TargetTemp)
                ' A stored value of 10000 is shown as "----" instead of a converted temperature.
                ' The same check is applied to each temperature except TargetTemp.
                If (m_structHK.Precision.HeatTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK.Precision.HeatTemp)
                End If
                If (m_structHK.Precision.TunnelTemp = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK.Precision.TunnelTemp)
                End If
                If (m_structHK.LowAlarmTemp = 10000) Then
                    dg_table(3, lines_num) = "----"
                Else
                    dg_table(3, lines_num) = TempToView_Int(m_structHK.LowAlarmTemp)
                End If
                If (m_structHK.HighAlarmTemp = 10000) Then
                    dg_table(4, lines_num) = "----"
                Else
                    dg_table(4, lines_num) = TempToView_Int(m_structHK.HighAlarmTemp)
                End If
                ' TargetPressure is unsigned, so only 0 gives "----". Otherwise it is divided by
                ' 1000 before conversion; for example, 1250 is passed as 1.25. IIf evaluates both
                ' branches, so PressureToView is also called with 0.
                dg_table(6, lines_num) = IIf((m_structHK.TargetPressure <= 0), "----", PressureToView(m_structHK.TargetPressure / 1000))
                ' MinLevel and MaxLevel are shown as raw byte values with no unit conversion.
                dg_table(8, lines_num) = m_structHK.Precision.MinLevel
                dg_table(9, lines_num) = m_structHK.Precision.MaxLevel

            ' This branch is identical to the one above. FloorHeat_1 and FloorHeat_2 are
            ' transferred for this range but are not shown by this renderer.
            Case Memory_Version.V3_13 To Memory_Version.V3_15
                lines_num = 0

                dg_table(0, lines_num) = Language("HK_CurveTargetTemperature")
                dg_table(1, lines_num) = Language("HK_CurveHeatTemperature")
                dg_table(2, lines_num) = Language("HK_CurveTunnelTemperature")
                dg_table(3, lines_num) = Language("HK_CurveLowAlarmTemperature")
                dg_table(4, lines_num) = Language("HK_CurveHiAlarmTemperature")
                dg_table(6, lines_num) = Language("HK_CurveTargetPressure")
                dg_table(8, lines_num) = Language("MinLevel")
                dg_table(9, lines_num) = Language("MaxLevel")

                lines_num += 1

                dg_table(0, lines_num) = TempToView_Int(m_structHK.TargetTemp)
                If (m_structHK.Precision.HeatTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK.Precision.HeatTemp)
                End If
                If (m_structHK.Precision.TunnelTemp = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK.Precision.TunnelTemp)
                End If
                If (m_structHK.LowAlarmTemp = 10000) Then
                    dg_table(3, lines_num) = "----"
                Else
                    dg_table(3, lines_num) = TempToView_Int(m_structHK.LowAlarmTemp)
                End If
                If (m_structHK.HighAlarmTemp = 10000) Then
                    dg_table(4, lines_num) = "----"
                Else
                    dg_table(4, lines_num) = TempToView_Int(m_structHK.HighAlarmTemp)
                End If
                dg_table(6, lines_num) = IIf((m_structHK.TargetPressure <= 0), "----", PressureToView(m_structHK.TargetPressure / 1000))
                dg_table(8, lines_num) = m_structHK.Precision.MinLevel
                dg_table(9, lines_num) = m_structHK.Precision.MaxLevel

            ' Newest layout, read from m_structHK_New.
            Case Else
                lines_num = 0

                dg_table(0, lines_num) = Language("HK_CurveTargetTemperature")
                dg_table(1, lines_num) = Language("HK_CurveHeatTemperature")
                dg_table(2, lines_num) = Language("HK_TempAndRHTunnelTemperature")
                dg_table(3, lines_num) = Language("HK_CurveLowAlarmTemperature")
                dg_table(4, lines_num) = Language("HK_CurveHiAlarmTemperature")
                ' Row 5 carries TunnelAlarmTemp. Every later row moves down by one, so rows 6 and
                ' 8 become the blank spacers.
                dg_table(5, lines_num) = Language("PP_Temp_Curve6")
                dg_table(7, lines_num) = Language("HK_CurveTargetPressure")
                dg_table(9, lines_num) = Language("MinLevel")
                dg_table(10, lines_num) = Language("MaxLevel")

                lines_num += 1

                ' TargetTemp has no 10000 check, so that value would be converted like any other.
                dg_table(0, lines_num) = TempToView_Int(m_structHK_New.TargetTemp)
                If (m_structHK_New.Precision.HeatTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK_New.Precision.HeatTemp)
                End If
                If (m_structHK_New.Precision.TunnelTemp = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK_New.Precision.TunnelTemp)
                End If
                If (m_structHK_New.LowAlarmTemp = 10000) Then
                    dg_table(3, lines_num) = "----"
                Else
                    dg_table(3, lines_num) = TempToView_Int(m_structHK_New.LowAlarmTemp)
                End If
                If (m_structHK_New.HighAlarmTemp = 10000) Then
                    dg_table(4, lines_num) = "----"
                Else
                    dg_table(4, lines_num) = TempToView_Int(m_structHK_New.HighAlarmTemp)
                End If
                ' The same 10000 rule applies to the tunnel alarm value in row 5.
                If (m_structHK_New.TunnelAlarmTemp = 10000) Then
                    dg_table(5, lines_num) = "----"
                Else
                    dg_table(5, lines_num) = TempToView_Int(m_structHK_New.TunnelAlarmTemp)
                End If
                ' Same zero rule and divide-by-1000 scaling as the older layouts, now in row 7.
                dg_table(7, lines_num) = IIf((m_structHK_New.TargetPressure <= 0), "----", PressureToView(m_structHK_New.TargetPressure / 1000))
                ' The raw level bytes move to rows 9 and 10.
                dg_table(9, lines_num) = m_structHK_New.Precision.MinLevel
                dg_table(10, lines_num) = m_structHK_New.Precision.MaxLevel

        End Select
    End Sub

    ''' <summary>
    ''' Fills the table for the PIG_WITH_SENSOR types outside standard mode. It uses the same
    ''' two-pass label/value scheme and the same 10000 and zero-pressure rules as
    ''' ConvertForPrecision.
    ''' </summary>
    Private Sub ConvertForPig(ByRef dg_table As datagridTable)

        Dim lines_num As Int32

        Select Case m_intMemoryVersion
            ' In the oldest range the pig rendering matches ConvertForPrecision row for row,
            ' because floor heat values are not transferred there.
            Case Memory_Version.V1_18 To Memory_Version.V3_12
                lines_num = 0

                dg_table(0, lines_num) = Language("HK_CurveTargetTemperature")
                dg_table(1, lines_num) = Language("HK_CurveHeatTemperature")
                dg_table(2, lines_num) = Language("HK_CurveTunnelTemperature")
                dg_table(3, lines_num) = Language("HK_CurveLowAlarmTemperature")
                dg_table(4, lines_num) = Language("HK_CurveHiAlarmTemperature")
                dg_table(6, lines_num) = Language("HK_CurveTargetPressure")
                dg_table(8, lines_num) = Language("MinLevel")
                dg_table(9, lines_num) = Language("MaxLevel")

                lines_num += 1

                dg_table(0, lines_num) = TempToView_Int(m_structHK.TargetTemp)
                If (m_structHK.Precision.HeatTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK.Precision.HeatTemp)
                End If
                If (m_structHK.Precision.TunnelTemp = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK.Precision.TunnelTemp)
                End If
                If (m_structHK.LowAlarmTemp = 10000) Then
                    dg_table(3, lines_num) = "----"
                Else
                    dg_table(3, lines_num) = TempToView_Int(m_structHK.LowAlarmTemp)
                End If
                If (m_structHK.HighAlarmTemp = 10000) Then
                    dg_table(4, lines_num) = "----"
                Else
                    dg_table(4, lines_num) = TempToView_Int(m_structHK.HighAlarmTemp)
                End If
                dg_table(6, lines_num) = IIf((m_structHK.TargetPressure <= 0), "----", PressureToView(m_structHK.TargetPressure / 1000))
                dg_table(8, lines_num) = m_structHK.Precision.MinLevel
                dg_table(9, lines_num) = m_structHK.Precision.MaxLevel

            Case Memory_Version.V3_13 To Memory_Version.V3_15
                lines_num = 0

                dg_table(0, lines_num) = Language("HK_CurveTargetTemperature")
                dg_table(1, lines_num) = Language("HK_CurveHeatTemperature")
                ' From V3_13 on, floor heat 1 and 2 take rows 2 and 3. Tunnel, low alarm and high
                ' alarm move to rows 4 to 6.
                dg_table(2, lines_num) = Language("HK_FloorHeat1")
                dg_table(3, lines_num) = Language("HK_FloorHeat2")
                dg_table(4, lines_num) = Language("HK_CurveTunnelTemperature")
                dg_table(5, lines_num) = Language("HK_CurveLowAlarmTemperature")
                dg_table(6, lines_num) = Language("HK_CurveHiAlarmTemperature")
                ' Rows 7 and 9 are the blank spacers in this layout.
                dg_table(8, lines_num) = Language("HK_CurveTargetPressure")
                dg_table(10, lines_num) = Language("MinLevel")
                dg_table(11, lines_num) = Language("MaxLevel")

                lines_num += 1

                dg_table(0, lines_num) = TempToView_Int(m_structHK.TargetTemp)
                If (m_structHK.Precision.HeatTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK.Precision.HeatTemp)
                End If
                ' FloorHeat_1 and FloorHeat_2 follow the same 10000 rule as the other
                ' temperatures.
                If (m_structHK.Precision.FloorHeat_1 = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK.Precision.FloorHeat_1)
                End If
                If (m_structHK.Precision.FloorHeat_2 = 10000) Then
                    dg_table(3, lines_num) = "----"
                Else
                    dg_table(3, lines_num) = TempToView_Int(m_structHK.Precision.FloorHeat_2)
                End If
                If (m_structHK.Precision.TunnelTemp = 10000) Then
                    dg_table(4, lines_num) = "----"
                Else
                    dg_table(4, lines_num) = TempToView_Int(m_structHK.Precision.TunnelTemp)
                End If
                If (m_structHK.LowAlarmTemp = 10000) Then
                    dg_table(5, lines_num) = "----"
                Else
                    dg_table(5, lines_num) = TempToView_Int(m_structHK.LowAlarmTemp)
                End If
                If (m_structHK.HighAlarmTemp = 10000) Then
                    dg_table(6, lines_num) = "----"
                Else
                    dg_table(6, lines_num) = TempToView_Int(m_structHK.HighAlarmTemp)
                End If

                ' Pressure moves to row 8 and the level bytes to rows 10 and 11. The highest row,
                ' 11, is why SetRowsAndColsNum gives 12 for pig types in this range.
                dg_table(8, lines_num) = IIf((m_structHK.TargetPressure <= 0), "----", PressureToView(m_structHK.TargetPressure / 1000))
                dg_table(10, lines_num) = m_structHK.Precision.MinLevel
                dg_table(11, lines_num) = m_structHK.Precision.MaxLevel

            ' Newest pig layout, read from m_structHK_New.
            Case Else
                lines_num = 0

                dg_table(0, lines_num) = Language("HK_CurveTargetTemperature")
                dg_table(1, lines_num) = Language("HK_CurveHeatTemperature")
                dg_table(2, lines_num) = Language("HK_FloorHeat1")
                dg_table(3, lines_num) = Language("HK_FloorHeat2")
                dg_table(4, lines_num) = Language("HK_CurveTunnelTemperature")
                dg_table(5, lines_num) = Language("HK_CurveLowAlarmTemperature")
                dg_table(6, lines_num) = Language("HK_CurveHiAlarmTemperature")
                ' The tunnel alarm value takes row 7, which makes rows 8 and 10 the blank spacers.
                dg_table(7, lines_num) = Language("PP_Temp_Curve6")
                dg_table(9, lines_num) = Language("HK_CurveTargetPressure")
                dg_table(11, lines_num) = Language("MinLevel")
                dg_table(12, lines_num) = Language("MaxLevel")

                lines_num += 1

                dg_table(0, lines_num) = TempToView_Int(m_structHK_New.TargetTemp)
                If (m_structHK_New.Precision.HeatTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK_New.Precision.HeatTemp)
                End If
                If (m_structHK_New.Precision.FloorHeat_1 = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK_New.Precision.FloorHeat_1)
                End If
                If (m_structHK_New.Precision.FloorHeat_2 = 10000) Then
                    dg_table(3, lines_num) = "----"
                Else
                    dg_table(3, lines_num) = TempToView_Int(m_structHK_New.Precision.FloorHeat_2)
                End If
                If (m_structHK_New.Precision.TunnelTemp = 10000) Then
                    dg_table(4, lines_num) = "----"
                Else
                    dg_table(4, lines_num) = TempToView_Int(m_structHK_New.Precision.TunnelTemp)
                End If
                If (m_structHK_New.LowAlarmTemp = 10000) Then
                    dg_table(5, lines_num) = "----"
                Else
                    dg_table(5, lines_num) = TempToView_Int(m_structHK_New.LowAlarmTemp)
                End If
                If (m_structHK_New.HighAlarmTemp = 10000) Then
                    dg_table(6, lines_num) = "----"
                Else
                    dg_table(6, lines_num) = TempToView_Int(m_structHK_New.HighAlarmTemp)
                End If
                ' The same 10000 rule applies to TunnelAlarmTemp here.
                If (m_structHK_New.TunnelAlarmTemp = 10000) Then
                    dg_table(7, lines_num) = "----"
                Else
                    dg_table(7, lines_num) = TempToView_Int(m_structHK_New.TunnelAlarmTemp)
                End If
                ' Pressure moves to row 9 and the level bytes to rows 11 and 12. That highest row,
                ' 12, matches the 13 rows set for pig types.
                dg_table(9, lines_num) = IIf((m_structHK_New.TargetPressure <= 0), "----", PressureToView(m_structHK_New.TargetPressure / 1000))
                dg_table(11, lines_num) = m_structHK_New.Precision.MinLevel
                dg_table(12, lines_num) = m_structHK_New.Precision.MaxLevel

        End Select
    End Sub

    ''' <summary>
    ''' Fills the table for STD_VENT mode for any controller type. The labels common to every
    ''' version are written first; lines_num then moves to the value column.
    ''' </summary>
    Private Sub ConvertForStandard(ByRef dg_table As datagridTable)

        Dim lines_num As Int32

        lines_num = 0

        ' Rows 3 and 5 get no label here. Row 3 is filled only in the newest layout, and row 5
        ' always stays blank.
        dg_table(0, lines_num) = Language("HK_CurveSetTemperature")
        dg_table(1, lines_num) = Language("HK_CurveLowAlarmTemperature")
        dg_table(2, lines_num) = Language("HK_CurveHiAlarmTemperature")
        dg_table(4, lines_num) = Language("HK_CurveTargetPressure")
        dg_table(6, lines_num) = Language("HK_CurveMinVentOn")
        dg_table(7, lines_num) = Language("HK_CurveMinVentOff")

        lines_num += 1

        ' The value rows use the same 10000 and zero-pressure rules as the other renderers.
        ' MinVentOn and MinVentOff are shown unconverted.
        Select Case m_intMemoryVersion
            Case Memory_Version.V1_18 To Memory_Version.V3_12
                dg_table(0, lines_num) = TempToView_Int(m_structHK.TargetTemp)
                If (m_structHK.LowAlarmTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK.LowAlarmTemp)
                End If
                If (m_structHK.HighAlarmTemp = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK.HighAlarmTemp)
                End If
                dg_table(4, lines_num) = IIf((m_structHK.TargetPressure <= 0), "----", PressureToView(m_structHK.TargetPressure / 1000))
                dg_table(6, lines_num) = m_structHK.Standard.MinVentOn
                dg_table(7, lines_num) = m_structHK.Standard.MinVentOff

            ' This branch is identical to the one above; the floor heat fields are not shown in
            ' standard mode.
            Case Memory_Version.V3_13 To Memory_Version.V3_15
                dg_table(0, lines_num) = TempToView_Int(m_structHK.TargetTemp)
                If (m_structHK.LowAlarmTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK.LowAlarmTemp)
                End If
                If (m_structHK.HighAlarmTemp = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK.HighAlarmTemp)
                End If
                dg_table(4, lines_num) = IIf((m_structHK.TargetPressure <= 0), "----", PressureToView(m_structHK.TargetPressure / 1000))
                dg_table(6, lines_num) = m_structHK.Standard.MinVentOn
                dg_table(7, lines_num) = m_structHK.Standard.MinVentOff

            ' Newest layout, read from m_structHK_New. Labels written here must target column 0,
            ' which is lines_num - 1 because lines_num is already 1.
            Case Else

                ' Fills the otherwise empty row 3 label, which pairs with the TunnelAlarmTemp
                ' value written below.
                dg_table(3, lines_num - 1) = Language("HK_CurveTunnelTemperature")

                dg_table(0, lines_num) = TempToView_Int(m_structHK_New.TargetTemp)
                If (m_structHK_New.LowAlarmTemp = 10000) Then
                    dg_table(1, lines_num) = "----"
                Else
                    dg_table(1, lines_num) = TempToView_Int(m_structHK_New.LowAlarmTemp)
                End If
                If (m_structHK_New.HighAlarmTemp = 10000) Then
                    dg_table(2, lines_num) = "----"
                Else
                    dg_table(2, lines_num) = TempToView_Int(m_structHK_New.HighAlarmTemp)
                End If
                If (m_structHK_New.TunnelAlarmTemp = 10000) Then
                    dg_table(3, lines_num) = "----"
                Else
                    dg_table(3, lines_num) = TempToView_Int(m_structHK_New.TunnelAlarmTemp)
                End If
                ' Pressure stays in row 4 as in the older layouts, because row 3 was already
                ' reserved.
                dg_table(4, lines_num) = IIf((m_structHK_New.TargetPressure <= 0), "----", PressureToView(m_structHK_New.TargetPressure / 1000))
                dg_table(6, lines_num) = m_structHK_New.Standard.MinVentOn
                dg_table(7, lines_num) = m_structHK_New.Standard.MinVentOff

                ' Curtain rows 8 and 9 are written only in this layout. In the older layouts those
                ' rows stay empty even when natural ventilation is YES and SetRowsAndColsNum
                ' reserves 10 rows.
                If (m_enumNaturalVentilation = YES_NO.YES) Then
                    dg_table(8, lines_num - 1) = Language("HK_CurveCurtainMin")
                    dg_table(9, lines_num - 1) = Language("HK_CurveCurtainMax")
                    ' CurtainMin and CurtainMax are shown as raw values with no sentinel check.
                    dg_table(8, lines_num) = m_structHK_New.Standard.CurtainMin
                    dg_table(9, lines_num) = m_structHK_New.Standard.CurtainMax
                End If

        End Select
    End Sub

#End Region
End Class
