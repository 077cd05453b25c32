' Receives blocks of silo event records, unpacks them from conv_buf and appends them as rows to a
' history data table shown in a read-only grid. CopyData turns each record in a block into a
' SiloEventData and queues it. AddReceivedRecordToDB later takes one queued record per call and
' writes it as a row, turning the event code into localized text and the packed time into a time
' value. Grid headers come from SetLanguageColumns and are matched to the DB columns by position.
Imports DalnoMex
Imports DalnoMex.Utilities
Public Class SiloEvents
    Inherits SolnoLio.cHistoryTable

    ''' <summary>
    ''' CopyData reads the fields in this declared order, and the size taken from this structure in
    ''' the constructor becomes the record size.
    ''' </summary>
    Private Structure SiloEventData
        Dim SiloEventCode As SiloEventsCode 'short
        Dim GrowthDay As Short
        Dim SiloNumber As Short
        Dim RecordIndex As UShort
        Dim State As UShort
        Dim EmptySiloA2DRead As UShort
        Dim FilteredA2D As UShort
        Dim RawA2DRead As UShort
        Dim SiloWeight As Short
        Dim CurrentWeight As Short
        Dim Time As UInteger
    End Structure

    ''' <summary>
    ''' AddReceivedRecordToDB uses the member name to build a language key, so renaming a member
    ''' changes which text is looked up.
    ''' </summary>
    Private Enum SiloEventsCode As Short
        FillingSuccess_EVNT = 1
        FillingFail_EVNT = 2
        Empting_EVNT = 3
        AboveFillingDetection_EVNT = 4
        SiloInit_EVNT = 5
        GoodCalibration_EVNT = 6
        BadCalibration_EVNT = 7
        TruckCalibration_EVNT = 8
        NonTruckCalibration_EVNT = 9
        UpdateInventorySuccess_EVNT = 10
        UpdateInventoryFail_EVNT = 11
        ZeroChange_EVNT = 12
        A2DReset_EVNT = 13
        A2DInit_EVNT = 14
        MonitorA2DResetInit_EVNT = 15
        ReadPlug_EVNT = 16
        SiloFactorChange_EVNT = 17

    End Enum

    Dim m_objAlarmLanguage As MyCol

    Sub New()

        _ShowColumnsHeader = True

        m_objHistoryRecord = New SiloEventData() 'This statement initializes the data length
        struct_size = [sizeof](m_objHistoryRecord)

        m_strTableName = "Silo Events"

        DisposeObject(m_objHistoryRecord)

        ' The order must match SetLanguageColumns, because PrepareGridForDisplay gives column i
        ' the header at index i; both lists hold 11 entries.
        m_strListDBTableColumnsNames.Clear()
        m_strListDBTableColumnsNames.AddRange(New String() {"RecordIndex", "SiloEventCode", "Event", _
                                                            "GrowthDay", "Time", "SiloNumber", _
                                                            "EmptySiloA2DRead", "FilteredA2D", "RawA2DRead", _
                                                            "SiloWeight", "CurrentWeight"})

        ' Runs after the column names are filled in, since the table is built from them.
        CreateHistoryDBTable()

        select_last_row = True

        m_intRecordSize = struct_size
        m_intTableCommandID = 169
        m_boolUseGraph = False

    End Sub

    Public Overrides Property PCTableIndex() As Long
        Get
            Return m_intCurrentPCIndex
        End Get
        Set(ByVal value As Long)
            m_intCurrentPCIndex = value
        End Set
    End Property

    ''' <summary>
    ''' j is never reset inside the loop, so records sit back to back in conv_buf. For example, with
    ''' three records in a block, three structures are queued and PCTableIndex ends at the third
    ''' one's RecordIndex. With zero records, nothing is queued.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim j As Integer = 0
        For i = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New SiloEventData()

            ElementConverterA(conv_buf, m_objHistoryRecord.SiloEventCode, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.SiloNumber, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.State, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.EmptySiloA2DRead, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.FilteredA2D, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.RawA2DRead, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.SiloWeight, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.CurrentWeight, data_direction, j)
            ElementConverterA(conv_buf, m_objHistoryRecord.Time, data_direction, j)


            ' Keeps the last decoded RecordIndex, which PCTableIndex then returns.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)

            DisposeObject(m_objHistoryRecord)

        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer

        ' Every column is centred first; column 2, which holds the event text, is then set to left
        ' alignment.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
        Next
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleLeft

        Return True

    End Function

    Protected Overrides Sub SetLanguageColumns()

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' Empty header for the RecordIndex column, which is first in the DB column order.
        m_strListLanguageColumnsNames.Add("")
        m_strListLanguageColumnsNames.Add(Language.Item("SiloEventColumnHeader_EventCode"))
        m_strListLanguageColumnsNames.Add(Language.Item("SiloEventColumnHeader_Event"))
        m_strListLanguageColumnsNames.Add(Language.Item("PP_Day"))
        m_strListLanguageColumnsNames.Add(Language.Item("PP_Time"))
        m_strListLanguageColumnsNames.Add(Language.Item("SiloEventColumnHeader_SiloNumber"))
        m_strListLanguageColumnsNames.Add(Language.Item("SiloEventColumnHeader_EmptySilo"))
        m_strListLanguageColumnsNames.Add(Language.Item("SiloEventColumnHeader_A2DRead"))
        m_strListLanguageColumnsNames.Add(Language.Item("SiloEventColumnHeader_RawA2DRead"))
        m_strListLanguageColumnsNames.Add(Language.Item("SiloEventColumnHeader_Weight"))
        m_strListLanguageColumnsNames.Add(Language.Item("SiloEventColumnHeader_RawWeight"))

        ' Stores the header list under the table name.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub

    ''' <summary>
    ''' Handles only one queued record per call and returns at once when the queue is empty.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()

        If m_objRecordsQueue.Count = 0 Then Exit Sub

        m_objQueueRecord = m_objRecordsQueue.Dequeue

        If m_objQueueRecord Is Nothing Then

        Else


            m_objTableRecordToAdd = m_dtObjTableDB.NewRow


            m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay

            m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
            ' Records each added index so the base class can tell which records are already
            ' stored.
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

            ' Enum ToString gives the member name, so code 1 looks up
            ' "SiloEvent_FillingSuccess_EVNT"; a code outside the enum gives its number instead,
            ' for example "SiloEvent_18".
            m_objTableRecordToAdd("Event") = Language.Item("SiloEvent_" & m_objQueueRecord.SiloEventCode.ToString)
            m_objTableRecordToAdd("Time") = FromDosTimeFormatToTime(m_objQueueRecord.Time)

            m_objTableRecordToAdd("SiloEventCode") = Val(m_objQueueRecord.SiloEventCode)
            m_objTableRecordToAdd("SiloNumber") = m_objQueueRecord.SiloNumber
            m_objTableRecordToAdd("EmptySiloA2DRead") = m_objQueueRecord.EmptySiloA2DRead
            m_objTableRecordToAdd("FilteredA2D") = m_objQueueRecord.FilteredA2D
            m_objTableRecordToAdd("RawA2DRead") = m_objQueueRecord.RawA2DRead
            m_objTableRecordToAdd("SiloWeight") = m_objQueueRecord.SiloWeight
            m_objTableRecordToAdd("CurrentWeight") = m_objQueueRecord.CurrentWeight


            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)

        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ' Hands the grid a copy, so changes to the grid table do not reach m_dtObjTableDB.
        dg_table.Copy(m_dtObjTableDB.Copy)

    End Sub

    Public Overrides Sub SetRowsAndColsNum()

        ' The grid size follows whatever rows and columns the history table currently holds.
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count

    End Sub

End Class
