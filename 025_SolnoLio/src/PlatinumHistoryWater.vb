' Reads blocks of water history records from a controller buffer, derives total drink and
' percentage changes against the previous record, and turns queued records into rows of the
' "Water" table for a grid and a chart. CopyData fills one WaterHistoryRecordData per record,
' SetWaterDiffData compares it with the values kept in m_sngPreviousWater1 and
' m_sngPreviousWater2, and AddReceivedRecordToDB later formats dequeued records into DataRows.
' Those previous values are seeded from the last stored row when TableDB is set, so a loaded table
' should be assigned before new blocks are copied. InitializeTable supplies the device time object
' needed when a single record must be extrapolated.
Option Explicit On
Imports System.Timers
Imports System.Data.SqlClient
Imports System.Math
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports DalnoMex
Imports ZalviNo

Public Class PlatinumHistoryWater
    Inherits cPlatinumHistoryBaseClass


#Region "Structure members"


    ''' <summary>
    ''' One history record: ControllerData holds the values read from the buffer, late-bound as
    ''' Object, and CalculatedData holds the values derived from them.
    ''' </summary>
    Protected Structure WaterHistoryRecordData

        Public GrowthDay As Int16
        Public RecordIndex As Long
        Public CalculatedData As WaterCalculatedData
        Public ControllerData As Object

        Public Sub New(ByVal objWaterControllerData As Object)
            ControllerData = objWaterControllerData
        End Sub

        ''' <summary>
        ''' The first five enum members are written to ControllerData through late binding, resolved
        ''' at run time against the object passed to New; the other five go to CalculatedData.
        ''' </summary>
        Public Sub UpdateData(ByVal MemberToUpdate As WaterStructMember, ByVal Value As Object)
            Select Case MemberToUpdate
                Case WaterStructMember.Water_1
                    ControllerData.Water_1 = Value
                Case WaterStructMember.Water_2
                    ControllerData.Water_2 = Value
                Case WaterStructMember.Cooling
                    ControllerData.Cooling = Value
                Case WaterStructMember.Fogger
                    ControllerData.Fogger = Value
                Case WaterStructMember.Flushing
                    ControllerData.Flushing = Value
                Case WaterStructMember.ChangeTotalDrink
                    CalculatedData.ChangeTotalDrink = Value
                Case WaterStructMember.ChangeWater_1
                    CalculatedData.ChangeWater_1 = Value
                Case WaterStructMember.ChangeWater_2
                    CalculatedData.ChangeWater_2 = Value
                Case WaterStructMember.TotalDrink
                    CalculatedData.TotalDrink = Value
                Case WaterStructMember.TotalWater
                    CalculatedData.TotalWater = Value
            End Select
        End Sub

    End Structure


    ''' <summary>
    ''' The three values read per record; New measures the size of this class to set the record
    ''' size.
    ''' </summary>
    Protected Class WaterControllerData

        Public Water_1 As Single
        Public Water_2 As Single
        Public Cooling As Single
    End Class


    Protected Structure WaterCalculatedData

        Public ChangeTotalDrink As Single
        Public ChangeWater_1 As Single
        Public ChangeWater_2 As Single

        Public TotalDrink As Single
        Public TotalWater As Single

    End Structure


    ''' <summary>
    ''' Selects the target of UpdateData: the first five name controller values, the last five
    ''' calculated ones.
    ''' </summary>
    Protected Enum WaterStructMember
        Water_1
        Water_2
        Cooling
        Fogger
        Flushing
        ChangeTotalDrink
        ChangeWater_1
        ChangeWater_2
        TotalDrink
        TotalWater
    End Enum

#End Region

    ''' <summary>
    ''' Water_1 and Water_2 of the previous record, the reference for the next percentage change;
    ''' seeded from the table's last row or from the first record of a calculation run.
    ''' </summary>
    Private m_sngPreviousWater1 As Single
    Private m_sngPreviousWater2 As Single
    ''' <summary>
    ''' Found among the related objects by InitializeTable; only its GetTime is used, to extrapolate
    ''' a single record.
    ''' </summary>
    Private m_objDeviceTime As Object


    Private Function CalulateWaterDiffData(ByVal ReferenceValue As Single, ByVal CurrentValue As Single) As Single

        Dim DiffData As Single

        ' A zero reference yields -1, which AddReceivedRecordToDB shows as the n/a text; any
        ' result equal to -1 is displayed the same way.
        If ReferenceValue = 0 Then
            Return -1.0
        End If

        ' With one record to complete, the current value is scaled by 1440 / GetTime before
        ' comparing, e.g. reference 200, current 50, GetTime 720: 50*1440/720 = 100, 100/200*100 =
        ' 50, minus 100 gives -50. A current value of zero or less leaves the result at 0.
        If m_intTotalNofRecordsToComplete = 1 Then


            If CurrentValue > 0 Then

                DiffData = (CurrentValue * 1440) / m_objDeviceTime.GetTime

                DiffData = DiffData / ReferenceValue * 100

                DiffData -= 100


            End If


        Else
            ' Plain percentage change, e.g. reference 200 and current 250 give 25.
            DiffData = (CurrentValue - ReferenceValue) / ReferenceValue * 100
        End If


        Return DiffData

    End Function


    Protected Sub SetWaterDiffData()

        Dim PercentChangeTotalDrink As Single

        ' The first record of a run has no reference, so only the previous values are stored and
        ' its change fields keep their default 0.
        If m_intCalcIndexA = 0 Then
            ' first record

            m_sngPreviousWater1 = m_objHistoryRecord.ControllerData.Water_1
            m_sngPreviousWater2 = m_objHistoryRecord.ControllerData.Water_2

            Exit Sub

        End If

        ' Total drink compares the summed previous values with the summed current ones, e.g.
        ' previous 100+100 and current 120+130 give 25.
        PercentChangeTotalDrink = CalulateWaterDiffData(m_sngPreviousWater1 + m_sngPreviousWater2, m_objHistoryRecord.ControllerData.Water_1 + m_objHistoryRecord.ControllerData.Water_2)
        m_objHistoryRecord.UpdateData(WaterStructMember.ChangeTotalDrink, PercentChangeTotalDrink)

        PercentChangeTotalDrink = CalulateWaterDiffData(m_sngPreviousWater1, m_objHistoryRecord.ControllerData.Water_1)
        m_objHistoryRecord.UpdateData(WaterStructMember.ChangeWater_1, PercentChangeTotalDrink)

        PercentChangeTotalDrink = CalulateWaterDiffData(m_sngPreviousWater2, m_objHistoryRecord.ControllerData.Water_2)
        m_objHistoryRecord.UpdateData(WaterStructMember.ChangeWater_2, PercentChangeTotalDrink)


        ' Overwritten only after all three changes are computed, since each comparison needs the
        ' old values.
        m_sngPreviousWater1 = m_objHistoryRecord.ControllerData.Water_1
        m_sngPreviousWater2 = m_objHistoryRecord.ControllerData.Water_2

    End Sub


    ''' <summary>
    ''' Builds a throwaway record only to measure the byte size of the controller data, which sets
    ''' the record size and a buffer of 80 records.
    ''' </summary>
    Public Sub New()
        _ShowColumnsHeader = True

        Dim objWaterControllerData As New WaterControllerData
        m_objHistoryRecord = New WaterHistoryRecordData(objWaterControllerData)
        struct_size = Utilities.sizeof(m_objHistoryRecord.ControllerData)
        Utilities.DisposeObject(m_objHistoryRecord)


        m_strTableName = "Water"


        ' Seven column names; SetLanguageColumnsNames and LoadChart rely on this order by index.
        m_strListDBTableColumnsNames.AddRange({"TotalDrinkDaily", "TotalDrinkChange", "Water_1Daily", "Water_1Change", "Water_2Daily", "Water_2Change", "Coolpad"})

        select_last_row = True

        m_intRecordSize = struct_size
        m_intControllersHistoryBufferSizeInBytes = 80 * m_intRecordSize

        m_sngPreviousWater1 = 0.0
        m_sngPreviousWater2 = 0.0
    End Sub


    Public Overrides Property TableDB() As DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(ByVal dtData As DataTable)

            If dtData Is Nothing Then
                Exit Property
            End If

            MyBase.TableDB = dtData

            If dtData.Rows.Count = 0 Then
                Exit Property
            End If

            Dim dr As DataRow

            ' Seeds the previous values from the last stored row; otherwise they stay 0 until
            ' SetWaterDiffData stores a first record, and a comparison against 0 returns -1.
            dr = m_dtObjTableDB.Rows(m_dtObjTableDB.Rows.Count - 1)
            m_sngPreviousWater1 = dr.Item("Water_1Daily")
            m_sngPreviousWater2 = dr.Item("Water_2Daily")
        End Set
    End Property

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        ' RecordIndex is also kept in m_intListAddedIndexes, parsed with Val.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))


        ' The -1 sentinel from CalulateWaterDiffData becomes the localized n/a text; other changes
        ' go through RoundNumberForDisplay.
        m_objTableRecordToAdd.Item("TotalDrinkChange") = IIf(m_objQueueRecord.CalculatedData.ChangeTotalDrink = -1, Language("PP_na"), RoundNumberForDisplay(m_objQueueRecord.CalculatedData.ChangeTotalDrink))
        m_objTableRecordToAdd.Item("Water_1Change") = IIf(m_objQueueRecord.CalculatedData.ChangeWater_1 = -1, Language("PP_na"), RoundNumberForDisplay(m_objQueueRecord.CalculatedData.ChangeWater_1))
        m_objTableRecordToAdd.Item("Water_2Change") = IIf(m_objQueueRecord.CalculatedData.ChangeWater_2 = -1, Language("PP_na"), RoundNumberForDisplay(m_objQueueRecord.CalculatedData.ChangeWater_2))
        ' Daily values are stored as whole-number strings, e.g. 12.6 becomes "13".
        m_objTableRecordToAdd.Item("Water_1Daily") = String.Format("{0:0}", m_objQueueRecord.ControllerData.Water_1)
        m_objTableRecordToAdd.Item("Water_2Daily") = String.Format("{0:0}", m_objQueueRecord.ControllerData.Water_2)
        m_objTableRecordToAdd.Item("TotalDrinkDaily") = String.Format("{0:0}", m_objQueueRecord.CalculatedData.TotalDrink)
        ' The Cooling reading fills the Coolpad column.
        m_objTableRecordToAdd.Item("Coolpad") = String.Format("{0:0}", m_objQueueRecord.ControllerData.Cooling)


        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        ' ***  free objects  ***
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumnsNames()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' *** set language column names ***
        For i As Int32 = 0 To m_strListDBTableColumnsNames.Count - 2
            ' With the seven names from New, the loop stops at Count - 2 and looks up keys
            ' PPE_His_Water0 to PPE_His_Water5; the list is then filed under the table name.
            m_strListLanguageColumnsNames.Add(Language("PPE_His_Water" & i))
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    ' this function get an object of the user preference window as a parameter and initialize this object 
    ' settings on this class members
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' **** set managerial members  ****
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)


        For intCurrObj As Int32 = 0 To _RelatedObjects.Count - 1
            ' Matches related objects by runtime type name only; if several are named Time the
            ' last one wins, and if none is, m_objDeviceTime stays Nothing.
            Select Case _RelatedObjects(intCurrObj).GetType.Name
                Case "Time"
                    m_objDeviceTime = _RelatedObjects(intCurrObj)
                Case Else
                    Continue For
            End Select
        Next


    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim tempSingle As Single
        Dim tempInt As Int32 = 1


        ' For each record in the current block, builds a fresh record from conv_buf, derives its
        ' total and changes, then advances through AdvancedOffsetsAndGrowthDay.
        For intCurrRecord As Integer = 0 To m_intNofRecordsInBlock - 1


            m_objHistoryRecord = New WaterHistoryRecordData(New WaterControllerData)


            ' The three reads take values from conv_buf in the order Cooling, Water_1, Water_2;
            ' reordering them would shift every field.
            Utilities.ElementConverterA(conv_buf, tempSingle, data_direction, tempInt)
            m_objHistoryRecord.UpdateData(WaterStructMember.Cooling, tempSingle)

            Utilities.ElementConverterA(conv_buf, tempSingle, data_direction, tempInt)
            m_objHistoryRecord.UpdateData(WaterStructMember.Water_1, tempSingle)

            Utilities.ElementConverterA(conv_buf, tempSingle, data_direction, tempInt)
            m_objHistoryRecord.UpdateData(WaterStructMember.Water_2, tempSingle)

            ' TotalDrink is the sum of the two water values, e.g. 40 + 60 = 100.
            tempSingle = m_objHistoryRecord.ControllerData.Water_1 + m_objHistoryRecord.ControllerData.Water_2
            m_objHistoryRecord.UpdateData(WaterStructMember.TotalDrink, tempSingle)


            ' Must follow the Water_1 and Water_2 updates, since it compares them with the
            ' previous record.
            SetWaterDiffData()


            AdvancedOffsetsAndGrowthDay()

        Next


    End Sub

    ''' <summary>
    ''' Sets localized headers and centered alignment per column, makes the grid read-only and
    ''' freezes the first column so it stays visible when scrolling sideways; any exception is
    ''' logged and reported as False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim tempInt As Integer = 1

        Try

            ' **** set columns names ****
            For intCurrColumn As Int32 = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(intCurrColumn).HeaderText = m_strListLanguageColumnsNames(intCurrColumn)

                dg_display.ColumnAlignment(intCurrColumn) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.ReadOnly = True

            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True

        Catch ex As Exception
            Utilities.WriteErrorToFile("WaterHistory", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False
        End Try


    End Function


    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim dtReadOnlyData As New DataTable

        ' Charts a copy so the grid's own DataTable keeps all its columns.
        dtReadOnlyData = dg_table.GetDataTable.Copy
        ' Each RemoveAt shifts later columns left, so indexes 2, 3 and 4 remove what were
        ' originally columns 2, 4 and 6.
        dtReadOnlyData.Columns.RemoveAt(2)
        dtReadOnlyData.Columns.RemoveAt(3)
        dtReadOnlyData.Columns.RemoveAt(4)
        ' *** create chart object ***
        m_objChart = New ZalviNo.Chart(dtReadOnlyData, form_title, file_path, TableCaption, 12, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0.0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True
    End Function

End Class
