' Adapts the inherited analog-sensor table to two input cards. After the base initialization,
' InitializeTable rebuilds the per-card arrays of sensor-code names and the map from each code's
' name to its localized label. ConvertDataFromStructureToDataTable writes each row's number and
' its sensor's label into the grid. UpdateStruct turns each row's combo selection back into a code
' through the card array for that row. Both card arrays must be filled by InitializeTable before
' UpdateStruct runs.
Imports Ralsator
Imports DalnoMex

Public Class AnalogSensors
    Inherits Controller_406_Tables.AnalogSensors

    Public Sub New()

    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Emptied so the loop below refills the label map from scratch and replaces whatever the
        ' base initialization left in it.
        m_strListSensorsNames.Clear()

        ' The array position is the combo index read back in GetSensorCode, so this order must
        ' match the order of the combo items. Positions 10 to 19 hold the same codes on both
        ' cards, while positions 1 to 9 differ: Temperature1 to 9 here and Temperature10 to 18 on
        ' card 2.
        ReDim CARD_1_SENORS(19)
        CARD_1_SENORS(0) = AnalogSensorsCodes.None.ToString()
        CARD_1_SENORS(1) = AnalogSensorsCodes.Temperature1.ToString()
        CARD_1_SENORS(2) = AnalogSensorsCodes.Temperature2.ToString()
        CARD_1_SENORS(3) = AnalogSensorsCodes.Temperature3.ToString()
        CARD_1_SENORS(4) = AnalogSensorsCodes.Temperature4.ToString()
        CARD_1_SENORS(5) = AnalogSensorsCodes.Temperature5.ToString()
        CARD_1_SENORS(6) = AnalogSensorsCodes.Temperature6.ToString()
        CARD_1_SENORS(7) = AnalogSensorsCodes.Temperature7.ToString()
        CARD_1_SENORS(8) = AnalogSensorsCodes.Temperature8.ToString()
        CARD_1_SENORS(9) = AnalogSensorsCodes.Temperature9.ToString()
        CARD_1_SENORS(10) = AnalogSensorsCodes.HumidityIn1.ToString()
        CARD_1_SENORS(11) = AnalogSensorsCodes.HumidityIn2.ToString()
        CARD_1_SENORS(12) = AnalogSensorsCodes.HumidityOut.ToString()
        CARD_1_SENORS(13) = AnalogSensorsCodes.EggRoomHumidity.ToString()
        CARD_1_SENORS(14) = AnalogSensorsCodes.CO2.ToString()
        CARD_1_SENORS(15) = AnalogSensorsCodes.Light.ToString()
        CARD_1_SENORS(16) = AnalogSensorsCodes.CircuitBreaker.ToString()
        CARD_1_SENORS(17) = AnalogSensorsCodes.VentPosition1.ToString()
        CARD_1_SENORS(18) = AnalogSensorsCodes.VentPosition2.ToString()
        CARD_1_SENORS(19) = AnalogSensorsCodes.Power.ToString()

        ReDim CARD_2_SENORS(19)
        CARD_2_SENORS(0) = AnalogSensorsCodes.None.ToString()
        CARD_2_SENORS(1) = AnalogSensorsCodes.Temperature10.ToString()
        CARD_2_SENORS(2) = AnalogSensorsCodes.Temperature11.ToString()
        CARD_2_SENORS(3) = AnalogSensorsCodes.Temperature12.ToString()
        CARD_2_SENORS(4) = AnalogSensorsCodes.Temperature13.ToString()
        CARD_2_SENORS(5) = AnalogSensorsCodes.Temperature14.ToString()
        CARD_2_SENORS(6) = AnalogSensorsCodes.Temperature15.ToString()
        CARD_2_SENORS(7) = AnalogSensorsCodes.Temperature16.ToString()
        CARD_2_SENORS(8) = AnalogSensorsCodes.Temperature17.ToString()
        CARD_2_SENORS(9) = AnalogSensorsCodes.Temperature18.ToString()
        CARD_2_SENORS(10) = AnalogSensorsCodes.HumidityIn1.ToString()
        CARD_2_SENORS(11) = AnalogSensorsCodes.HumidityIn2.ToString()
        CARD_2_SENORS(12) = AnalogSensorsCodes.HumidityOut.ToString()
        CARD_2_SENORS(13) = AnalogSensorsCodes.EggRoomHumidity.ToString()
        CARD_2_SENORS(14) = AnalogSensorsCodes.CO2.ToString()
        CARD_2_SENORS(15) = AnalogSensorsCodes.Light.ToString()
        CARD_2_SENORS(16) = AnalogSensorsCodes.CircuitBreaker.ToString()
        CARD_2_SENORS(17) = AnalogSensorsCodes.VentPosition1.ToString()
        CARD_2_SENORS(18) = AnalogSensorsCodes.VentPosition2.ToString()
        CARD_2_SENORS(19) = AnalogSensorsCodes.Power.ToString()

        ' The loop counter runs over every integer value from None to ExhaustPressure, not only
        ' the values listed in the card arrays.
        Dim sensor_ As AnalogSensorsCodes

        For sensor_ = AnalogSensorsCodes.None To AnalogSensorsCodes.ExhaustPressure
            ' Each entry's label is the language text for "New_AnalogSensor_" plus the code name.
            ' The code name is the second argument, which ConvertDataFromStructureToDataTable uses
            ' to look the label up.
            m_strListSensorsNames.Add(Language("New_AnalogSensor_" & sensor_.ToString()), sensor_.ToString())
        Next

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ' Grid rows are 0-based, but analog_sensors is read from index 1. For example, row 0 shows
        ' "1" in column 0 and the label of analog_sensors(1) in column 1.
        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_table.AddData(i + 1, i, 0)
            Dim sensor_ As AnalogSensorsCodes = analog_sensors(i + 1)
            ' The lookup uses the enum name, so a stored code outside the None to ExhaustPressure
            ' range loaded in InitializeTable has no label entry.
            dg_table.AddData(m_strListSensorsNames([Enum].GetName(sensor_.GetType, sensor_)), i, 1)
        Next

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Column 1 of the display grid holds the combo selection index, narrowed with CByte to
            ' 0 to 255 before it is mapped back to a sensor code.
            analog_sensors(i + 1) = GetSensorCode(i, CByte(dg_display.Item(i, 1)))
        Next

    End Sub

    ''' <summary>
    ''' Converts a grid row and a combo index into a sensor code by taking the name at that index
    ''' from the row's card array and parsing it as an AnalogSensorsCodes value.
    ''' </summary>
    Private Function GetSensorCode(ByVal rowIndex As Integer, ByVal comboindex As Integer) As AnalogSensorsCodes

        Dim sensor_ As AnalogSensorsCodes

        Dim strSensor As String

        ' Rows 0 to 10 read from card 1 and later rows from card 2. For example, row 10 with combo
        ' index 1 gives Temperature1, while row 11 with combo index 1 gives Temperature10.
        If rowIndex <= 10 Then
            strSensor = CARD_1_SENORS(comboindex)
        Else
            strSensor = CARD_2_SENORS(comboindex)
        End If

        ' An index above 19 fails at the array access above, before this parse runs.
        sensor_ = [Enum].Parse(sensor_.GetType, strSensor)

        Return sensor_

    End Function

End Class
