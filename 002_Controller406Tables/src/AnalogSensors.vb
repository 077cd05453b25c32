' Maps each grid row of analog sensor slots to a sensor code and back. InitializeTable builds two
' 19-entry name tables, one per card, that differ only in positions 1 to 9: Temperature1–9 on the
' first card and Temperature10–18 on the second. It also builds a list of localized names keyed by
' code name. ConvertDataFromStructureToDataTable shows each slot's stored code as its localized
' name. UpdateStruct turns the combo position chosen in each row back into a code through the
' table of the card that row belongs to. The stored array analog_sensors is used from index 1, so
' grid row n maps to slot n + 1.
Imports Controller_403_Tables
Imports DalnoMex.Utilities
Public Class AnalogSensors
    Inherits Controller_403_Tables.AnalogSensors

    Sub New()
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Cleared so that repeated initialization rebuilds the name list rather than adding to it.
        m_strListSensorsNames.Clear()
        ' ReDim(18) gives indices 0 to 18; GetSensorCode uses the combo position as the index into
        ' this array.
        ReDim CARD_1_SENORS(18)
        CARD_1_SENORS(0) = modConsts.AnalogSensorsCodes.None.ToString
        CARD_1_SENORS(1) = modConsts.AnalogSensorsCodes.Temperature1.ToString
        CARD_1_SENORS(2) = modConsts.AnalogSensorsCodes.Temperature2.ToString
        CARD_1_SENORS(3) = modConsts.AnalogSensorsCodes.Temperature3.ToString
        CARD_1_SENORS(4) = modConsts.AnalogSensorsCodes.Temperature4.ToString
        CARD_1_SENORS(5) = modConsts.AnalogSensorsCodes.Temperature5.ToString
        CARD_1_SENORS(6) = modConsts.AnalogSensorsCodes.Temperature6.ToString
        CARD_1_SENORS(7) = modConsts.AnalogSensorsCodes.Temperature7.ToString
        CARD_1_SENORS(8) = modConsts.AnalogSensorsCodes.Temperature8.ToString
        CARD_1_SENORS(9) = modConsts.AnalogSensorsCodes.Temperature9.ToString
        CARD_1_SENORS(10) = modConsts.AnalogSensorsCodes.HumidityIn1.ToString
        CARD_1_SENORS(11) = modConsts.AnalogSensorsCodes.HumidityIn2.ToString
        CARD_1_SENORS(12) = modConsts.AnalogSensorsCodes.HumidityOut.ToString
        CARD_1_SENORS(13) = modConsts.AnalogSensorsCodes.CO2.ToString
        CARD_1_SENORS(14) = modConsts.AnalogSensorsCodes.Light.ToString
        CARD_1_SENORS(15) = modConsts.AnalogSensorsCodes.CircuitBreaker.ToString
        CARD_1_SENORS(16) = modConsts.AnalogSensorsCodes.VentPosition1.ToString
        CARD_1_SENORS(17) = modConsts.AnalogSensorsCodes.VentPosition2.ToString
        CARD_1_SENORS(18) = modConsts.AnalogSensorsCodes.Power.ToString
        ReDim CARD_2_SENORS(18)
        CARD_2_SENORS(0) = modConsts.AnalogSensorsCodes.None.ToString
        CARD_2_SENORS(1) = modConsts.AnalogSensorsCodes.Temperature10.ToString
        CARD_2_SENORS(2) = modConsts.AnalogSensorsCodes.Temperature11.ToString
        CARD_2_SENORS(3) = modConsts.AnalogSensorsCodes.Temperature12.ToString
        CARD_2_SENORS(4) = modConsts.AnalogSensorsCodes.Temperature13.ToString
        CARD_2_SENORS(5) = modConsts.AnalogSensorsCodes.Temperature14.ToString
        CARD_2_SENORS(6) = modConsts.AnalogSensorsCodes.Temperature15.ToString
        CARD_2_SENORS(7) = modConsts.AnalogSensorsCodes.Temperature16.ToString
        CARD_2_SENORS(8) = modConsts.AnalogSensorsCodes.Temperature17.ToString
        CARD_2_SENORS(9) = modConsts.AnalogSensorsCodes.Temperature18.ToString
        CARD_2_SENORS(10) = modConsts.AnalogSensorsCodes.HumidityIn1.ToString
        CARD_2_SENORS(11) = modConsts.AnalogSensorsCodes.HumidityIn2.ToString
        CARD_2_SENORS(12) = modConsts.AnalogSensorsCodes.HumidityOut.ToString
        CARD_2_SENORS(13) = modConsts.AnalogSensorsCodes.CO2.ToString
        CARD_2_SENORS(14) = modConsts.AnalogSensorsCodes.Light.ToString
        CARD_2_SENORS(15) = modConsts.AnalogSensorsCodes.CircuitBreaker.ToString
        CARD_2_SENORS(16) = modConsts.AnalogSensorsCodes.VentPosition1.ToString
        CARD_2_SENORS(17) = modConsts.AnalogSensorsCodes.VentPosition2.ToString
        CARD_2_SENORS(18) = modConsts.AnalogSensorsCodes.Power.ToString
        For idx As AnalogSensorsCodes = modConsts.AnalogSensorsCodes.None To AnalogSensorsCodes.Temperature25
            ' Every code from None through Temperature25 gets a localized name keyed by its enum
            ' name, which is the key ConvertDataFromStructureToDataTable looks it up by.
            m_strListSensorsNames.Add(Me.Language("New_AnalogSensor_" & idx.ToString), idx.ToString, Nothing, Nothing)
        Next
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim sensIndx As AnalogSensorsCodes
        For idx = 0 To m_intTableTotalRows - 1
            ' The row number is shown 1-based.
            dg_table.AddData(idx + 1, idx, 0)
            ' Slot 0 of analog_sensors is skipped, so row 0 reads slot 1.
            sensIndx = CType(analog_sensors(idx + 1), AnalogSensorsCodes)
            ' The stored code is turned into its enum name to find its localized label in the list
            ' built by InitializeTable.
            dg_table.AddData(m_strListSensorsNames((System.Enum.GetName(sensIndx.GetType, sensIndx))), idx, 1)
        Next
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim intSlotIndx As Integer

        For intRowIndx = 0 To m_intTableTotalRows - 1
            intSlotIndx = intRowIndx + 1
            ' Display column 1 is read as a byte and treated as a combo position, not as a sensor
            ' code.
            analog_sensors(intSlotIndx) = CByte(GetSensorCode(intRowIndx, CByte(dg_display.Item(intRowIndx, 1))))
        Next
    End Sub
    Private Function GetSensorCode(ByVal rowIndex As Integer, ByVal comboindex As Integer) As AnalogSensorsCodes
        Dim sensorName As String
        ' Rows 0 through 10 use the first card's table and rows 11 and up use the second. For
        ' example, row 12 with combo position 3 gives CARD_2_SENORS(3) = "Temperature12", parsed
        ' to AnalogSensorsCodes.Temperature12, while row 2 with position 3 gives Temperature3. A
        ' position above 18 falls outside both tables and throws.
        If rowIndex <= 10 Then
            sensorName = CARD_1_SENORS(comboindex)
        Else
            sensorName = CARD_2_SENORS(comboindex)
        End If
        ' Both tables hold enum names produced by ToString, so Parse turns them straight back into
        ' codes.
        Return CType([Enum].Parse(GetType(AnalogSensorsCodes), sensorName), AnalogSensorsCodes)
    End Function
End Class
