' Reads the fixed part of the main-screen record out of conv_buf into the status-and-info object
' of m_structMainScreen, with one ElementConverterA call per field in a fixed order. Every call
' shares the caller's index, so the order of the lines below is the buffer layout. After the
' single fields, four series are read: 10 average weights, 10 target weights, 24 average
' temperatures and 24 target temperatures. Each list is rebuilt from empty and then handed to the
' 24-hour temperature and 10-day weight data objects. Finally it logs the index reached and
' empties the silo inventory list.
Option Strict Off

Imports DalnoMex

Partial Public Class Dashboard
    Inherits cPlatinumProTable
    Public Sub CopyDataVer3(ByRef index As Integer, ByVal data_direction As DalnoMex.DataDirection)
        ' A single scratch value is reused as the read target in all four series loops. Single is
        ' a value type, so each Add stores the number held at that moment, and the next read
        ' cannot change entries already added.
        Dim temp As Single

        ' The field order here must match the buffer layout exactly. Every call reads at the
        ' shared index, so inserting, removing or swapping one line shifts every field and series
        ' read after it.
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentLevelCFM, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindSpeed, DataDirection.Receive, index)

        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumption, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWodPressure, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumptionRate, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentBirdsCountInHouse, DataDirection.Receive, index)

        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCFMPercentage, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBirdsLivability, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, DataDirection.Receive, index)

        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindDir, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, DataDirection.Receive, index)

        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, DataDirection.Receive, index)

        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intEggRoomTemperature, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWorkRoomTemperature, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedAreaTemperature, DataDirection.Receive, index)

        ' The status, zone, mode and stage fields continue the same sequence. Their position
        ' matters only relative to the temperature block above and the cycle block below.
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, DataDirection.Receive, index)

        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChanged, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAlarmFlag, DataDirection.Receive, index)

        ' These are the last single fields before the series. The loops that follow start reading
        ' at whatever index the call for m_intTempReminderFlag leaves.
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolIsControllerLocked, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentUser, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MinStage, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MaxStage, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_HumEggRoom, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intSwitchChangeFlag, DataDirection.Receive, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTempReminderFlag, DataDirection.Receive, index)


        ' The list is cleared first so it holds exactly the 10 values read here. Without the
        ' Clear, each call would append to the previous frame's values, and the list would grow to
        ' 20, 30 and so on.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Clear()
        For i As Integer = 1 To 10
            ElementConverterA(conv_buf, temp, DataDirection.Receive, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Add(temp)
        Next

        ' The target weights come right after the 10 averages, so the weight block takes 20
        ' consecutive reads. The same clear-then-fill rule keeps this list at exactly 10 entries.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Clear()
        For i As Integer = 1 To 10
            ElementConverterA(conv_buf, temp, DataDirection.Receive, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Add(temp)
        Next



        ' Each temperature series takes 24 reads. Counting the weight loops, the four loops
        ' together make 10 + 10 + 24 + 24 = 68 reads after the single fields.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Clear()
        For i As Integer = 1 To 24
            ElementConverterA(conv_buf, temp, DataDirection.Receive, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Add(temp)
        Next

        ' The target temperatures are read after all 24 averages, not interleaved with them. A
        ' layout that alternates average and target per hour would land in the wrong lists.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Clear()
        For i As Integer = 1 To 24
            ElementConverterA(conv_buf, temp, DataDirection.Receive, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Add(temp)
        Next

        ' The series are handed over only after all four loops have finished, so both chart data
        ' objects receive complete 24-entry and 10-entry series from this same call.
        m_objLast24HoursTemeratureData.AvgData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature
        m_objLast24HoursTemeratureData.TargetData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature
        m_objLast10DaysWeightData.AvgData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight
        m_objLast10DaysWeightData.TargetData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight
        ' Logs the index after the static part, so the buffer position can be compared with the
        ' expected record length when fields are added or removed above.
        WriteLoggerFile("Main screen", "CopyDataVer2", 0, 0, "index at the end of static part: " + CType(index, String))
        ' The silo inventory list is emptied at the end and is not refilled anywhere in this
        ' method, so it is always left empty when this method returns.
        m_structMainScreen.m_IntSiloInventory.Clear()


    End Sub

End Class
