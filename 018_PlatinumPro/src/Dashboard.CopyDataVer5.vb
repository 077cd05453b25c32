' Decodes one block of main-screen status data from conv_buf into the dashboard's status object,
' moving the shared index forward as each value is consumed. The block starts with a fixed run of
' scalar fields, followed by four sample series: ten average weights, ten target weights, 24
' average temperatures and 24 target temperatures. The series are then handed to the chart data
' objects, and the position reached is logged. Callers must supply an index pointing at the start
' of this block, since every read depends on the reads before it.
Imports DalnoMex


Partial Class Dashboard
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Fill the dashboard data
    ''' </summary>
    Sub CopyDataVer5(ByRef index As Int32, ByVal data_direction As DataDirection)

        ' Holds one sample at a time for the series loops, and is reused for all 68 of them.
        ' Single is a value type, so each Add stores the value read on that pass.
        Dim SingleTemp As Single

        ' Every conversion in this method passes C_TO_VB and takes index by reference. The fixed
        ' order of these calls therefore decides which buffer position lands in which field, so
        ' inserting, removing or reordering a line shifts every field that follows it.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentLevelCFM, DataDirection.C_TO_VB, index)

        ' Feed, water and weight totals come next, in the order the buffer carries them. Keep them
        ' adjacent when editing, so that the layout still matches the sender.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindSpeed, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumption, DataDirection.C_TO_VB, index)
        ' Pressure readings are not grouped together here. The order is set by the buffer layout,
        ' not by meaning.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWodPressure, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumptionRate, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentBirdsCountInHouse, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCFMPercentage, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBirdsLivability, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindDir, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, DataDirection.C_TO_VB, index)
        ' Both emergency temperature targets are converted with the same call as the scalar
        ' fields. The size each one takes in the buffer is decided inside ElementConverterA by the
        ' target's type.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intEggRoomTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWorkRoomTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedAreaTemperature, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, DataDirection.C_TO_VB, index)
        ' From this point the block mixes flags, Booleans and counters. Each target's declared
        ' type decides how ElementConverterA reads it, so changing a field's type changes how much
        ' of the buffer it takes.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChanged, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAlarmFlag, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolIsControllerLocked, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentUser, DataDirection.C_TO_VB, index)
        ' The minimum and maximum stage are read back to back. Their values are only stored here,
        ' not checked against each other.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MinStage, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MaxStage, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_HumEggRoom, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsFeeding, DataDirection.C_TO_VB, index)
        ' Female and male weights and weight counts are read as two pairs. The average of each
        ' pair comes before its count.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_FemalesAverageWeight, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MalesAverageWeight, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_FemalesNoOfWeights, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MalesNoOfWeights, DataDirection.C_TO_VB, index)

        ' The switch-change and temperature-reminder flags close the scalar section. Everything
        ' after them is read in loops of fixed length.
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intSwitchChangeFlag, DataDirection.C_TO_VB, index)
        Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTempReminderFlag, DataDirection.C_TO_VB, index)

        ' Clearing first means the list ends up with exactly ten values for this refresh instead
        ' of adding to the previous refresh's contents.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Clear()
        ' The loop reads a fixed ten values whatever their content, so the buffer must always
        ' carry all ten, even when fewer days are meaningful.
        For i As Integer = 1 To 10
            Utilities.ElementConverterA(conv_buf, SingleTemp, DataDirection.C_TO_VB, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Add(SingleTemp)
        Next
        ' Target weights follow the ten average weights directly. The list is cleared for the same
        ' reason, so that it also holds exactly ten values.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Clear()
        For i As Integer = 1 To 10
            Utilities.ElementConverterA(conv_buf, SingleTemp, DataDirection.C_TO_VB, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Add(SingleTemp)
        Next
        ' The 24 hourly average temperatures come after the 20 weight samples. The count of 24 is
        ' fixed by the loop bounds, not taken from the buffer.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Clear()
        For i As Integer = 1 To 24
            Utilities.ElementConverterA(conv_buf, SingleTemp, DataDirection.C_TO_VB, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Add(SingleTemp)
        Next
        ' The 24 target temperatures finish the sample series. At that point 68 Single values have
        ' been read in total.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Clear()
        For i As Integer = 1 To 24
            Utilities.ElementConverterA(conv_buf, SingleTemp, DataDirection.C_TO_VB, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Add(SingleTemp)
        Next

        ' The temperature chart data receives the refilled hourly lists. Filling them completely
        ' before this point means the chart is given a full set of 24 values for each series.
        m_objLast24HoursTemeratureData.AvgData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature
        m_objLast24HoursTemeratureData.TargetData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature

        ' The weight chart data receives the ten-value average and target lists, set in the same
        ' way as the temperature pair.
        m_objLast10DaysWeightData.AvgData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight
        m_objLast10DaysWeightData.TargetData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight
        ' The logged index shows where the fixed-size section ended, which helps when checking
        ' that the buffer layout and this method still agree.
        Utilities.WriteLoggerFile("Main screen", "CopyDataVer2", 0, 0, "index at the end of static part: " & index, 0, False, False, "", False, False)
        ' The silo inventory collection is emptied at the end. Nothing in this method adds to it,
        ' so it is left empty when the method returns.
        m_structMainScreen.m_IntSiloInventory.Clear()

    End Sub

End Class
