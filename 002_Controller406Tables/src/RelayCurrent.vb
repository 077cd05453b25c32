' Transfers current-sensing data for 80 relays through conv_buf, one fixed nine-field record per
' relay in relay order. In the ENCODE direction the relay-current list is rebuilt and holds only
' relays on Precision switch cards, keyed by 1-based relay number. In the other direction the same
' records are taken from the list in order. The list must therefore already hold one record per
' Precision relay.
Imports Controller_405_Tables.RelayCurrent
Imports DalnoMex.Utilities

Public Class RelayCurrent
    Inherits Controller_405_Tables.RelayCurrent

    Sub New()

    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Shared by every ElementConverterA call below, starting from m_intRecordSize + 2.
        Dim intTempSize As Integer = CInt(m_intRecordSize + 2)
        Dim idxListItem As Integer
        Dim Trash As Byte
        Try

            If data_direction = DataDirection.ENCODE Then
                m_objListRelayCurrent.Clear()
            End If

            For idxCurrent As Integer = 0 To 79
                If data_direction = DataDirection.ENCODE Then
                    m_objRelayCurrentData = New CompleteRelayCurrentRecord
                Else
                    ' SortedList values come in ascending relay number, so idxListItem walks the
                    ' Precision relays in the same order the loop meets them.
                    If m_enumListRelaySwitchCardType(idxCurrent) = SWITCHED_CARD_TYPE.Precision Then
                        m_objRelayCurrentData = m_objListRelayCurrent.Values(idxListItem)
                        idxListItem += 1
                    Else
                        ' Non-Precision relays get a throwaway record, so their nine fields are
                        ' still converted and then dropped.
                        m_objRelayCurrentData = New CompleteRelayCurrentRecord
                    End If
                End If
                ' The order of these nine calls is the record layout; reordering them would shift
                ' every field that follows.
                ElementConverterA(conv_buf, m_objRelayCurrentData.ControllerData.Calibrated, data_direction, intTempSize)
                ElementConverterA(conv_buf, m_objRelayCurrentData.ControllerData.Alarm, data_direction, intTempSize)
                ElementConverterA(conv_buf, m_objRelayCurrentData.ControllerData.Voltage, data_direction, intTempSize)
                ' The fourth field is not kept anywhere and lands in Trash.
                ElementConverterA(conv_buf, Trash, data_direction, intTempSize)
                ElementConverterA(conv_buf, m_objRelayCurrentData.ControllerData.Cal_off, data_direction, intTempSize)
                ElementConverterA(conv_buf, m_objRelayCurrentData.ControllerData.Cal_on, data_direction, intTempSize)
                ElementConverterA(conv_buf, m_objRelayCurrentData.ControllerData.Nominal, data_direction, intTempSize)
                ElementConverterA(conv_buf, m_objRelayCurrentData.ControllerData.Min, data_direction, intTempSize)
                ElementConverterA(conv_buf, m_objRelayCurrentData.ControllerData.Max, data_direction, intTempSize)
                If m_enumListRelaySwitchCardType(idxCurrent) = SWITCHED_CARD_TYPE.Precision And data_direction = DataDirection.ENCODE Then
                    ' _RelaysLayout is 1-based, so relay idxCurrent reads entry idxCurrent + 1.
                    m_objRelayCurrentData.RelayFunction = CInt(_RelaysLayout(idxCurrent + 1))
                    m_objRelayCurrentData.RelayNumber = idxCurrent + 1
                    m_objRelayCurrentData.IsAuger = False
                    ' Functions from AUGER1 to AUGER4, inclusive, mark the relay as an auger.
                    If _RelaysLayout(idxCurrent + 1) >= Relays.AUGER1 And _RelaysLayout(idxCurrent + 1) <= Relays.AUGER4 Then
                        m_objRelayCurrentData.IsAuger = True
                    End If
                    ' Keyed by relay number, so relay 1 (idxCurrent 0) sorts first.
                    m_objListRelayCurrent.Add(m_objRelayCurrentData.RelayNumber, m_objRelayCurrentData)
                End If

            Next

        Catch obj_exception As Exception
            ' The failure is logged with the controller and table command ids, then rethrown to
            ' the caller.
            WriteErrorToFile("RelayCurrent", "CopyData", CByte(m_intControllerID), m_intTableCommandID, obj_exception.ToString)
            Throw obj_exception
        End Try
    End Sub

End Class
