' Decodes one main-screen status record from the shared buffer conv_buf into the dashboard's
' status-and-info object, then hands the history series to the weight and temperature chart
' objects. Every read passes the same by-reference index, so the fields must be read in exactly
' this order for each value to line up with its slot in the record. There are 46 single-field
' reads, then four fixed-length series with 10 + 10 + 24 + 24 = 68 values. The method then logs
' the index it reached and empties the silo inventory list.
Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class Dashboard
    Inherits cPlatinumProTable

#Region "Screen 1 Copy Data To Laptop"

    ''' <summary>
    ''' index is taken ByRef so the caller sees the position reached after the last read. Every call
    ''' below passes DataDirection.Read regardless of data_direction.
    ''' </summary>
    Public Sub CopyDataVer2(ByRef index As Integer, ByVal data_direction As DalnoMex.DataDirection)

        ' Scratch value reused by all four series loops. Each Single is read into it and then
        ' added, so each list entry holds that value as it stood at the time it was added.
        Dim sngCurrValue As Single

        ' The 46 scalar fields from here to the temperature-reminder flag are read back to back
        ' with the shared index. Inserting, removing or reordering any line shifts every later
        ' field and all four series onto the wrong bytes.
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentLevelCFM, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindSpeed, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumption, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWodPressure, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumptionRate, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentBirdsCountInHouse, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCFMPercentage, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBirdsLivability, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindDir, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, DataDirection.Read, index)
        ' These two fields are read with the same call as the scalars around them, so they occupy
        ' one slot each in this sequence, like their neighbours.
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intEggRoomTemperature, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, DataDirection.Read, index)
        ' The rain, signature-change, alarm, lock and user fields keep their positions here even
        ' though they are flags rather than measurements, because the order alone decides where
        ' each is read from.
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChanged, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAlarmFlag, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolIsControllerLocked, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentUser, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MinStage, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_MaxStage, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_HumEggRoom, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intSwitchChangeFlag, DataDirection.Read, index)
        ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTempReminderFlag, DataDirection.Read, index)

        ' Clearing before the loop keeps the list at exactly 10 entries per call. Without it, a
        ' second call would leave 20 entries, the first 10 coming from the earlier record.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Clear()
        For i As Integer = 1 To 10
            ElementConverterA(conv_buf, sngCurrValue, DataDirection.Read, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Add(sngCurrValue)
        Next

        ' The target-weight series follows the average-weight series directly in the record, so
        ' the two loops must stay in this order.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Clear()
        For i As Integer = 1 To 10
            ElementConverterA(conv_buf, sngCurrValue, DataDirection.Read, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Add(sngCurrValue)
        Next

        ' The hourly series hold 24 values each, against 10 for the daily series. Changing a loop
        ' bound changes how many values are consumed and moves everything after it.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Clear()
        For i As Integer = 1 To 24
            ElementConverterA(conv_buf, sngCurrValue, DataDirection.Read, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Add(sngCurrValue)
        Next

        ' This is the last series read. After it, index points past the 46 scalar fields and all
        ' 68 series values.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Clear()
        For i As Integer = 1 To 24
            ElementConverterA(conv_buf, sngCurrValue, DataDirection.Read, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Add(sngCurrValue)
        Next

        ' The chart objects are assigned only after all four lists are filled, so they never
        ' receive a partially read series.
        Me.m_objLast24HoursTemeratureData.AvgData = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature)
        Me.m_objLast24HoursTemeratureData.TargetData = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature)

        ' Weight series go to the 10-day weight chart object, mirroring the temperature assignment
        ' above with the same average/target pairing.
        Me.m_objLast10DaysWeightData.AvgData = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight)
        Me.m_objLast10DaysWeightData.TargetData = (m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight)

        ' Logs where the fixed-size section ended. This lets the record length consumed here be
        ' compared against the data actually received.
        WriteLoggerFile("Dash Board", "CopyDataVer2", , , "index at the end of static part: " & index)

        ' The silo inventory list is emptied here, and nothing in this method refills it.
        m_structMainScreen.m_IntSiloInventory.Clear()

    End Sub

#End Region

End Class
