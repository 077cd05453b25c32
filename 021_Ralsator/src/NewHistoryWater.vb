' Decodes water history records from the conversion buffer and stores them as formatted rows in a
' local DB table. The constructor measures the record size, reshapes the column list and creates
' the table. CopyData reads five values per record, derives the drink and water totals and passes
' each record on through SetWaterDiffData and AdvancedOffsetsAndGrowthDay. AddReceivedRecordToDB
' later drains queued records into rows, and SetLanguageColumnsNames builds headers from the final
' column list, so header order follows the constructor's column order.
Imports SolnoLio
Imports DalnoMex

Public Class NewHistoryWater
    Inherits PlatinumHistoryWater
    Public Sub New()
        ' The temporary record is built with the extended controller data, so the measured size
        ' covers the Fogger and Flushing fields too; it is disposed once measured.
        m_objHistoryRecord = New WaterHistoryRecordData(New PPWaterControllerData())
        struct_size = Utilities.sizeof(m_objHistoryRecord.ControllerData)
        Utilities.DisposeObject(m_objHistoryRecord)
        ' Coolpad is taken out and re-appended after TotalWater so the last four columns run
        ' TotalWater, Coolpad, Fogger, Flushing; if Coolpad is absent, Remove does nothing and it
        ' is only appended.
        m_strListDBTableColumnsNames.Remove("Coolpad")
        m_strListDBTableColumnsNames.AddRange({"TotalWater", "Coolpad", "Fogger", "Flushing"})
        CreateHistoryDBTable()
        m_intRecordSize = struct_size
        m_intControllersHistoryBufferSizeInBytes = 80L * m_intRecordSize
        m_intTableCommandID = 126
    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()
        ' Takes the oldest queued record, so at least one record must be queued before this runs.
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        ' The index is also kept in the list of added indexes, alongside the row.
        m_intListAddedIndexes.Add(m_objQueueRecord.RecordIndex)
        ' A change of -1 means no value and is shown as the localized PP_na text; IIf evaluates
        ' both branches, so the Language lookup runs on every call.
        m_objTableRecordToAdd("TotalDrinkChange") = IIf(m_objQueueRecord.CalculatedData.ChangeTotalDrink = -1, Language("PP_na"), m_objQueueRecord.CalculatedData.ChangeTotalDrink)
        m_objTableRecordToAdd("Water_1Change") = IIf(m_objQueueRecord.CalculatedData.ChangeWater_1 = -1, Language("PP_na"), m_objQueueRecord.CalculatedData.ChangeWater_1)
        m_objTableRecordToAdd("Water_2Change") = IIf(m_objQueueRecord.CalculatedData.ChangeWater_2 = -1, Language("PP_na"), m_objQueueRecord.CalculatedData.ChangeWater_2)
        ' The {0:0} format rounds to a whole number, so 12.6 is stored as "13".
        m_objTableRecordToAdd("Water_1Daily") = String.Format("{0:0}", (m_objQueueRecord.ControllerData.Water_1))
        m_objTableRecordToAdd("Water_2Daily") = String.Format("{0:0}", (m_objQueueRecord.ControllerData.Water_2))
        m_objTableRecordToAdd("TotalDrinkDaily") = String.Format("{0:0}", m_objQueueRecord.CalculatedData.TotalDrink)
        m_objTableRecordToAdd("Coolpad") = String.Format("{0:0}", (m_objQueueRecord.ControllerData.Cooling))
        m_objTableRecordToAdd("Fogger") = String.Format("{0:0}", (m_objQueueRecord.ControllerData.Fogger))
        m_objTableRecordToAdd("Flushing") = String.Format("{0:0}", (m_objQueueRecord.ControllerData.Flushing))
        m_objTableRecordToAdd("TotalWater") = String.Format("{0:0}", (m_objQueueRecord.CalculatedData.TotalWater))
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        ' Both the queued record and the row are disposed only after the row has been added to the
        ' table.
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumnsNames()
        ' Both lists are cleared first so that repeated calls rebuild the headers instead of
        ' appending to them, and the keyed Add below does not meet an existing key.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("History_Day"))
        ' The first two DB columns are skipped and share the single Day header added above; each
        ' remaining column gets a prefixed key, so TotalWater looks up
        ' WaterHistoryColumnHeader_TotalWater.
        For i = 2 To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language("WaterHistoryColumnHeader_" & m_strListDBTableColumnsNames.Item(i)).ToString)
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' index is the read position in conv_buf; no line here advances it, so each successive
        ' read depends on ElementConverterA moving it on.
        Dim index As Integer = 1
        Dim tempdata As Single
        Try
            ' A new record is created for every record in the block and then handed on at the end
            ' of the iteration.
            For RecordIndex = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New WaterHistoryRecordData(New PPWaterControllerData())
                ' Five Single values are read per record, in the fixed order Water_1, Water_2,
                ' Cooling, Fogger, Flushing.
                Utilities.ElementConverterA(conv_buf, tempdata, data_direction, index)
                m_objHistoryRecord.UpdateData(WaterStructMember.Water_1, tempdata)
                Utilities.ElementConverterA(conv_buf, tempdata, data_direction, index)
                m_objHistoryRecord.UpdateData(WaterStructMember.Water_2, tempdata)
                ' TotalDrink is derived rather than read, for example 120 + 80 gives 200.
                tempdata = m_objHistoryRecord.ControllerData.Water_1 + m_objHistoryRecord.ControllerData.Water_2
                m_objHistoryRecord.UpdateData(WaterStructMember.TotalDrink, tempdata)
                Utilities.ElementConverterA(conv_buf, tempdata, data_direction, index)
                m_objHistoryRecord.UpdateData(WaterStructMember.Cooling, tempdata)
                Utilities.ElementConverterA(conv_buf, tempdata, data_direction, index)
                m_objHistoryRecord.UpdateData(WaterStructMember.Fogger, tempdata)
                Utilities.ElementConverterA(conv_buf, tempdata, data_direction, index)
                m_objHistoryRecord.UpdateData(WaterStructMember.Flushing, tempdata)
                ' TotalWater sums all five read values and is computed before the -1 overrides
                ' below, so it keeps the real amounts.
                tempdata = m_objHistoryRecord.ControllerData.Water_1 + m_objHistoryRecord.ControllerData.Water_2 + m_objHistoryRecord.ControllerData.Cooling + m_objHistoryRecord.ControllerData.Fogger + m_objHistoryRecord.ControllerData.Flushing
                m_objHistoryRecord.UpdateData(WaterStructMember.TotalWater, tempdata)
                ' When the current PC index is 1, Flushing, Cooling and Fogger are overwritten
                ' with -1 after both totals have already been set.
                If m_intCurrentPCIndex = 1 Then
                    m_objHistoryRecord.UpdateData(WaterStructMember.Flushing, -1)
                    m_objHistoryRecord.UpdateData(WaterStructMember.Cooling, -1)
                    m_objHistoryRecord.UpdateData(WaterStructMember.Fogger, -1)
                End If
                MyBase.SetWaterDiffData()
                Me.AdvancedOffsetsAndGrowthDay()
            Next RecordIndex
        Catch ex As Exception
            ' On any failure, the current record is disposed and the error is logged, and the
            ' remaining records in the block are not read.
            Utilities.DisposeObject(m_objHistoryRecord)
            Utilities.WriteErrorToFile("NewHistoryWater", "CopyData", m_intControllerID, TableCmd, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Extends the base water controller data with Fogger and Flushing values; these fields enter
    ''' the size measured in the constructor.
    ''' </summary>
    Protected Class PPWaterControllerData
        Inherits WaterControllerData
        Public [Fogger] As Single
        Public [Flushing] As Single
    End Class

End Class
