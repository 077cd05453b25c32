' Unpacks one received main-screen status message from the shared conv_buf into the Dashboard's
' m_structMainScreen status record, then hands its history series to the temperature and weight
' chart data objects. CopyDataVer1 reads a fixed sequence of scalar fields, then four runs of
' Single values: 10 daily average weights, 10 daily target weights, 24 hourly average temperatures
' and 24 hourly target temperatures. Every read goes through DalnoMex.Utilities.ElementConverterA
' with DataDirection.Receive. The index is passed by reference into the method and on to each
' conversion call, so the position the calls leave it at is what the caller gets back and what the
' log line prints. The silo inventory list is emptied at the end and is not refilled here.
Imports DalnoMex
Imports ZalviNo

Partial Public Class Dashboard
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Expects index to point at the first status field in conv_buf. Every field is read through
    ''' the same index, so the statements below must stay in the same order as the values in the
    ''' received buffer. Inserting, removing or reordering one line would shift every field that
    ''' follows it.
    ''' </summary>
    Public Sub CopyDataVer1(ByRef index As Integer, ByVal data_direction As DataDirection)
        ' A Single scratch value receives each history sample before it is appended. It is reused
        ' by all four loops, the temperature loops included, so every history entry is read as a
        ' Single whatever it measures.
        Dim templistPreviousWeight As Single
        ' The scalar status fields start here. Each call fills the named member of
        ' m_objMainScreenStatusAndInfoData from conv_buf at the current index.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentLevelCFM, DataDirection.Receive, index) ' get current level cfm
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyFeed, DataDirection.Receive, index) ' get m_intDailyFeed
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDailyWater, DataDirection.Receive, index) ' get m_intDailyWater
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageWeight, DataDirection.Receive, index) ' get m_intAverageWeight
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindSpeed, DataDirection.Receive, index) ' get m_intWindSpeed
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumption, DataDirection.Receive, index) ' get m_intFeedConsumption
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWodPressure, DataDirection.Receive, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFeedConsumptionRate, DataDirection.Receive, index)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentBirdsCountInHouse, DataDirection.Receive, index) ' get Number Of Birds.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCFMPercentage, DataDirection.Receive, index) ' get m_intCFMPercentage
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBirdsLivability, DataDirection.Receive, index) ' get m_intBirdsLivability
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intPressure, DataDirection.Receive, index) ' get m_intPressure
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetPressure, DataDirection.Receive, index) ' get m_intTargetPressure
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intFlock, DataDirection.Receive, index) ' get m_intFlock
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intDay, DataDirection.Receive, index) ' get m_intDay
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindDir, DataDirection.Receive, index) ' get m_intWindDir
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTime, DataDirection.Receive, index) ' get m_intTime
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycleTime, DataDirection.Receive, index) ' get m_intCycleTime
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intNumberOfWeights, DataDirection.Receive, index) ' get m_intNumberOfWeights
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTemperatureOffset, DataDirection.Receive, index) ' get m_intTemperatureOffset
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTargetTemperature, DataDirection.Receive, index) ' get m_intTargetTemperature
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAverageTemperature, DataDirection.Receive, index) ' get m_intAverageTemperature
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHouseTemperature, DataDirection.Receive, index) ' get m_intHouseTemperature
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTunnelTemperature, DataDirection.Receive, index) ' get m_intTunnelTemperature
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intOutsideTemperature, DataDirection.Receive, index) ' get m_intOutsideTemperature
        ' The two emergency temperature members are read with the same single converter call as
        ' the scalars around them, and their place in this sequence fixes where they sit in the
        ' buffer.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature1, DataDirection.Receive, index) ' get m_listIntEmergencyTemperature1
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listIntEmergencyTemperature2, DataDirection.Receive, index) ' get m_listIntEmergencyTemperature2
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intWindChillTemperature, DataDirection.Receive, index) ' get m_intWindChillTemperature
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAtticTemperature, DataDirection.Receive, index) ' get m_intAtticTemperature
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intStatus, DataDirection.Receive, index) ' get m_intStatus
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intBroodinZone, DataDirection.Receive, index) ' get m_intBroodinZone
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentMode, DataDirection.Receive, index) ' get m_intVentMode
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intVentStagePrecition, DataDirection.Receive, index) ' get m_intVentStagePrecition
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCycle, DataDirection.Receive, index) ' get m_intCycle
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intHumidityAverage, DataDirection.Receive, index) ' get m_intHumidityAverage
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_IsRaining, DataDirection.Receive, index) ' is raining
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolSignatureHasChanged, DataDirection.Receive, index) ' get what's changed variable (States or alarmes)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intAlarmFlag, DataDirection.Receive, index) ' get m_intAlarmFlag - which alarm is on right now.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_boolIsControllerLocked, DataDirection.Receive, index) ' get m_boolIsControllerLocked. If controller is lock.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intCurrentUser, DataDirection.Receive, index) ' get m_intCurrentUser number.
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intSwitchChangeFlag, DataDirection.Receive, index) ' get m_intSwitchChangeFlag
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structMainScreen.m_objMainScreenStatusAndInfoData.m_intTempReminderFlag, DataDirection.Receive, index) ' get TempReminderFlag variable
        ' Each history list is cleared before its loop. After every call it then holds exactly
        ' this message's samples, 10 here, instead of growing across messages.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Clear()
        ' Samples are appended in buffer order, so the first value read becomes element 0. After
        ' ten iterations the list has a Count of 10.
        For cnt As Integer = 1 To 10
            DalnoMex.Utilities.ElementConverterA(conv_buf, templistPreviousWeight, DataDirection.Receive, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight.Add(templistPreviousWeight)
        Next

        ' The target weights follow the ten averages directly in the buffer and are collected the
        ' same way, giving a second list of 10.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Clear()
        For cnt As Integer = 1 To 10
            DalnoMex.Utilities.ElementConverterA(conv_buf, templistPreviousWeight, DataDirection.Receive, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight.Add(templistPreviousWeight)
        Next
        ' The 24 hourly average temperatures come next, read through the same Single scratch
        ' variable. After the loop the list holds indices 0 to 23 in the order received.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Clear()
        For cnt As Integer = 1 To 24
            DalnoMex.Utilities.ElementConverterA(conv_buf, templistPreviousWeight, DataDirection.Receive, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature.Add(templistPreviousWeight)
        Next
        ' The hourly targets close the history block. In total the four loops read 10 + 10 + 24 +
        ' 24 = 68 Single values.
        m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Clear()
        For cnt As Integer = 1 To 24
            DalnoMex.Utilities.ElementConverterA(conv_buf, templistPreviousWeight, DataDirection.Receive, index)
            m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature.Add(templistPreviousWeight)
        Next

        ' The chart data objects are given the freshly refilled lists. Each chart gets an average
        ' series and a target series of the same length: 24 for temperature and 10 for weight.
        m_objLast24HoursTemeratureData.AvgData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsAvgTemperature
        m_objLast24HoursTemeratureData.TargetData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast24HrsTargetTemperature
        m_objLast10DaysWeightData.AvgData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaysAvgWeight
        m_objLast10DaysWeightData.TargetData = m_structMainScreen.m_objMainScreenStatusAndInfoData.m_listLast10DaystargetWeight

        ' Logs the index reached after the fixed-layout part. It shows where in conv_buf any
        ' further data would begin, which helps check that the sequence above matches the length
        ' of the received message.
        DalnoMex.Utilities.WriteLoggerFile("Main screen", "CopyDataVer1", 0, 0, "index at the end of static part: " & index, 0, False, False, "", False, False)

        ' Silo inventory is only emptied here, and nothing in this method adds entries back. After
        ' this call m_IntSiloInventory stays empty until other code fills it.
        m_structMainScreen.m_IntSiloInventory.Clear()

    End Sub
End Class
