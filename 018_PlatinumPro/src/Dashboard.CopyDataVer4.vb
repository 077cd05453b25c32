' Unpacks one block of main-screen status data from the shared byte buffer conv_buf into the
' fields of m_structMainScreen.m_objMainScreenStatusAndInfoData, moving through the buffer from
' the caller's index. Every read goes through DalnoMex.Utilities.ElementConverterA in the
' byte-to-element direction and passes the same ByRef index, so the order of the reads is the byte
' layout of the block. After the fixed fields, four history lists are rebuilt from 68 further
' readings and handed to the 24-hour temperature and 10-day weight objects. The method then logs
' the final index and empties the silo inventory list. A caller has to fill conv_buf and set index
' to the start of this block before calling, and it gets back whatever position the reads left in
' index.
Option Strict Off
Imports Ralsator
Imports Dundas.Charting.WinControl.Chart
Imports Dundas.Charting.WinControl
Partial Public Class Dashboard
    Inherits cPlatinumProTable
    ''' <summary>
    ''' index is ByRef, so the caller sees the position reached after the last read and can continue
    ''' parsing later sections of conv_buf from there; every read here uses FromByteToElement
    ''' regardless of data_direction.
    ''' </summary>
    Public Sub CopyDataVer4(ByRef index As Integer, ByVal data_direction As DalnoMex.DataDirection)

        ' The fixed part starts here; each line reads the next element at index, so inserting,
        ' removing or reordering a line shifts every field after it and misreads the rest of the
        ' block.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentLevelCFM, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindSpeed, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumption, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWodPressure, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumptionRate, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentBirdsCountInHouse, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCFMPercentage, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBirdsLivability, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindDir, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        ' The two emergency temperature fields are passed to the same converter as the scalar
        ' fields, so how many bytes they take is decided by ElementConverterA for their type, not
        ' by this method.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intEggRoomTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWorkRoomTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedAreaTemperature, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, DalnoMex.DataDirection.FromByteToElement, index)
        ' The rain, signature-changed, controller-locked and feeding fields are read in the same
        ' sequence as the numeric ones; their place in the list, not their type, fixes where in
        ' the buffer they come from.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChanged, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAlarmFlag, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolIsControllerLocked, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentUser, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MinStage, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MaxStage, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_HumEggRoom, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsFeeding, DalnoMex.DataDirection.FromByteToElement, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intSwitchChangeFlag, DalnoMex.DataDirection.FromByteToElement, index)
        ' This is the last fixed field; the history arrays that follow start at whatever index
        ' this read leaves.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTempReminderFlag, DalnoMex.DataDirection.FromByteToElement, index)

        'listLast10DaysAvgWeight

        Dim temp As Single

        ' Clearing first makes every call rebuild the list from scratch, so after this loop it
        ' holds exactly 10 entries instead of growing by 10 on each refresh.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Clear()
        For i As Integer = 1 To 10
            ' Readings are added in buffer order, so the first value read becomes element 0 of the
            ' list.
            DalnoMex.Utilities.ElementConverterA(conv_buf, temp, DalnoMex.DataDirection.FromByteToElement, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Add(temp)
        Next
        ' Target weights come straight after the 10 average weights in the buffer; like the
        ' average list, this one ends with exactly 10 entries per call.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Clear()
        For i As Integer = 1 To 10
            DalnoMex.Utilities.ElementConverterA(conv_buf, temp, DalnoMex.DataDirection.FromByteToElement, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Add(temp)
        Next
        ' Hourly averages follow the weight data: 24 readings, cleared first so the list always
        ' ends with 24 entries.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Clear()
        For i As Integer = 1 To 24
            DalnoMex.Utilities.ElementConverterA(conv_buf, temp, DalnoMex.DataDirection.FromByteToElement, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Add(temp)
        Next
        ' The 24 hourly targets are the last values of the fixed block; with the weight data this
        ' makes the history section 68 readings long.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Clear()
        For i As Integer = 1 To 24
            DalnoMex.Utilities.ElementConverterA(conv_buf, temp, DalnoMex.DataDirection.FromByteToElement, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Add(temp)
        Next
        ' The chart data objects are given the freshly rebuilt lists only after all four loops
        ' finish, so they get complete lists rather than partially filled ones.
        m_objLast24HoursTemeratureData.AvgData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature
        m_objLast24HoursTemeratureData.TargetData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature
        ' Average and target weight lists both hold 10 entries here, so each AvgData entry has a
        ' TargetData entry at the same position.
        m_objLast10DaysWeightData.AvgData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight
        m_objLast10DaysWeightData.TargetData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight

        ' Logs the buffer position reached after the fixed part, which is where any following
        ' section of conv_buf begins.
        DalnoMex.Utilities.WriteLoggerFile("Main screen", "CopyDataVer2", 0, 0, "index at the end of static part: " & index)

        ' The silo inventory list is emptied at this point and nothing later in this method adds
        ' to it, so it stays empty when the method returns.
        m_structMainScreen.m_IntSiloInventory.Clear()
    End Sub

End Class
