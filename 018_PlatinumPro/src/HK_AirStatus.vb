' Presents one air status record from the controller as a read-only grid of four columns and ten
' rows. The constructor fixes the table command ID and takes the record size from the layout of
' HK_AirStatusStruct. CopyData moves that record field by field between conv_buf and m_structHK.
' ConvertDataFromStructureToDataTable reads only m_structHK, so CopyData must fill it first; it
' then writes labelled, unit-converted text cells, and PrepareGridForDisplay styles the grid.
Imports DalnoMex

Public Class HK_AirStatus : Inherits cPlatinumProTable

    Sub New()

        m_intTableCommandID = 156

        m_structHK = New HK_AirStatusStruct
        ' The record size comes from the structure's layout, so a field added to
        ' HK_AirStatusStruct also needs a matching ElementConverterA call in CopyData, or the size
        ' and the transfer will disagree.
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = Me.struct_size
        Me._ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Offset starts at 1, and the same variable runs through every call below, so the call
        ' order is the record's field order: the three readings and the weight, then the minimum,
        ' maximum and current air blocks, then the fan flag. The grid shows these blocks as
        ' current, minimum, maximum.
        Dim offset As Integer = 1

        ElementConverterA(conv_buf, m_structHK.AverageTemperature, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.OutsideTemperature, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.InsideHumidiy, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.Weight, data_direction, offset)

        ElementConverterA(conv_buf, m_structHK.MinimumAir.Level, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.CycleOnTime, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.CycleOffTime, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.TotalAir, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.MinimumAir.AirPerKg, data_direction, offset)

        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.Level, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.CycleOnTime, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.CycleOffTime, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.TotalAir, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.MaxsimumAir.AirPerKg, data_direction, offset)

        ElementConverterA(conv_buf, m_structHK.CurrentAir.Level, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.CycleOnTime, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.CycleOffTime, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.TotalAir, data_direction, offset)
        ElementConverterA(conv_buf, m_structHK.CurrentAir.AirPerKg, data_direction, offset)

        ElementConverterA(conv_buf, m_structHK.FanDefineInCurrentLevel, data_direction, offset)


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Columns 1 to 3 hold the current, minimum and maximum values and are centred, while
        ' column 0 keeps its default alignment for the labels.
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27

        ' Row 4 carries the Current/Min/Max captions that ConvertDataFromStructureToDataTable
        ' writes, so it is styled as a header.
        dg_display.SetRowAsHeader(4)


        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Four columns are one label column plus current, minimum and maximum. Ten rows are four
        ' single readings, one caption row and five air property rows.
        m_intTableTotalColumns = 4
        m_intTableTotalRows = 10
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("PP_Avg") & " " & Language("PP_Temperature")
        dg_table(1, 0) = Language("HK_TempAndRHOutTemperature")
        dg_table(2, 0) = Language("PP_Humidity")
        ' The unit label key is built from the numeric value of weight_unit, so each unit setting
        ' needs its own PP_Weight_Unit entry in the language table.
        dg_table(3, 0) = Language("PP_Weight") & " " & Language("PP_Weight_Unit" & Val(Me.weight_unit))

        dg_table(4, 0) = ""
        dg_table(4, 1) = Language("PP_Current")
        dg_table(4, 2) = Language("PP_Min")
        dg_table(4, 3) = Language("PP_Max")

        dg_table(5, 0) = Language("PP_Level")

        dg_table(6, 0) = Language("PP_Cycle") & " " & Language("PP_ONN")

        dg_table(7, 0) = Language("PP_Cycle") & " " & Language("PP_OFF")

        dg_table(8, 0) = Language("PP_TotalAir") & "   " & Language("PP_Capacity_Unit" & Val(Me.capacity_unit))

        dg_table(9, 0) = Language("PP_Air") & " / " & Language("PP_Weight") & "   " & Language("PP_Capacity_UnitHotKey" & Val(Me.capacity_unit)) & "/ " & Language("PP_Weight_Unit" & Val(Me.weight_unit))


        ' Temperatures arrive in hundredths. A raw 10000 divides to exactly 100 and shows "---",
        ' while for example 2350 becomes 23.5 and goes through TempToView.
        If (m_structHK.AverageTemperature / 100) = 100 Then
            dg_table(0, 1) = "---"
        Else : dg_table(0, 1) = TempToView(m_structHK.AverageTemperature / 100)

        End If

        If (m_structHK.OutsideTemperature / 100) = 100 Then
            dg_table(1, 1) = "---"
        Else : dg_table(1, 1) = TempToView(m_structHK.OutsideTemperature / 100)
        End If

        ' Humidity is also in hundredths. Only a raw -100, which divides to -1, shows "---";
        ' otherwise 4567 gives 45.67, displayed rounded as "46%".
        If (m_structHK.InsideHumidiy / 100) = -1 Then
            dg_table(2, 1) = "---"
        Else : dg_table(2, 1) = String.Format("{0:0}", m_structHK.InsideHumidiy / 100) & "%"

        End If


        ' Weight is divided by 1000 with no missing-value check, so a raw 2500 reaches
        ' WeightToView as 2.5.
        dg_table(3, 1) = WeightToView(m_structHK.Weight / 1000)

        dg_table(5, 1) = m_structHK.CurrentAir.Level

        ' When the fan flag is not 1, both current cycle cells show "---" whatever times are
        ' stored. The minimum and maximum columns use the same -1 marker but are not gated by the
        ' flag.
        If m_structHK.FanDefineInCurrentLevel = 1 Then
            If m_structHK.CurrentAir.CycleOnTime = -1 Then
                dg_table(6, 1) = "---"
            Else
                dg_table(6, 1) = m_structHK.CurrentAir.CycleOnTime

            End If


            If m_structHK.CurrentAir.CycleOffTime = -1 Then
                dg_table(7, 1) = "---"
            Else
                dg_table(7, 1) = m_structHK.CurrentAir.CycleOffTime

            End If
        Else
            dg_table(6, 1) = "---"
            dg_table(7, 1) = "---"
        End If

        ' Total air passes through CapacityToView and is shown as a whole number. Air per weight
        ' goes through AirWeightConvertor in the To_Dundas direction and keeps two decimals.
        dg_table(8, 1) = String.Format("{0:0}", CapacityToView(m_structHK.CurrentAir.TotalAir))
        dg_table(9, 1) = Format(AirWeightConvertor(m_structHK.CurrentAir.AirPerKg, DataDirection.To_Dundas), "0.00")

        dg_table(5, 2) = m_structHK.MinimumAir.Level

        If m_structHK.MinimumAir.CycleOnTime = -1 Then
            dg_table(6, 2) = "---"
        Else
            dg_table(6, 2) = m_structHK.MinimumAir.CycleOnTime

        End If


        If m_structHK.MinimumAir.CycleOffTime = -1 Then
            dg_table(7, 2) = "---"
        Else
            dg_table(7, 2) = m_structHK.MinimumAir.CycleOffTime

        End If

        dg_table(8, 2) = Format(CapacityToView(m_structHK.MinimumAir.TotalAir), "0")
        dg_table(9, 2) = Format(AirWeightConvertor(m_structHK.MinimumAir.AirPerKg, DataDirection.To_Dundas), "0.00")


        dg_table(5, 3) = m_structHK.MaxsimumAir.Level

        If m_structHK.MaxsimumAir.CycleOnTime = -1 Then
            dg_table(6, 3) = "---"
        Else
            dg_table(6, 3) = m_structHK.MaxsimumAir.CycleOnTime

        End If


        If m_structHK.MaxsimumAir.CycleOffTime = -1 Then
            dg_table(7, 3) = "---"
        Else
            dg_table(7, 3) = m_structHK.MaxsimumAir.CycleOffTime

        End If

        dg_table(8, 3) = Format(CapacityToView(m_structHK.MaxsimumAir.TotalAir), "0")
        dg_table(9, 3) = Format(AirWeightConvertor(m_structHK.MaxsimumAir.AirPerKg, DataDirection.To_Dundas), "0.00")


    End Sub


    Private m_structHK As HK_AirStatusStruct


    Private Structure AirProperty
        Dim Level As UInt16
        Dim CycleOnTime As Int32
        Dim CycleOffTime As Int32
        Dim TotalAir As Int32
        Dim AirPerKg As Single
    End Structure

    Private Structure HK_AirStatusStruct

        Public AverageTemperature As Int16
        Public OutsideTemperature As Int16
        Public InsideHumidiy As Int16
        Public Weight As Int32

        Public MinimumAir As AirProperty
        Public MaxsimumAir As AirProperty
        Public CurrentAir As AirProperty
        Public FanDefineInCurrentLevel As Byte


    End Structure


End Class
