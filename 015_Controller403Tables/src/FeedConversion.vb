' Reads blocks of feed-conversion history records out of the conversion buffer and adds one
' DataTable row per record, scaling weight, feed-conversion ratio and daily feed into display
' units. The constructor sizes a record from the private structure, names the value columns and
' creates the table. CopyData walks the buffer field by field in structure order and calls
' AddReceivedRecordToDB for each record as soon as it is decoded, so there is no queue.
' SetLanguageColumns fills the header list that PrepareGridForDisplay then applies, and LoadChart
' plots a copy of the grid's table.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio
Imports System.Windows.Forms

Public Class FeedConversion
    Inherits cHistoryTable

    ''' <summary>
    ''' The field order here is the record layout in the buffer, and CopyData converts the fields in
    ''' this same order; reordering either one shifts every later field.
    ''' </summary>
    Private Structure FeedConversion_Struct
        Public GrowthDay As Int16
        Public RecordIndex As UInt16
        Public BirdWeight As UInt16
        Public FeedConversion As Int32
        Public DailyFeed As UInt32
    End Structure

    Public Sub New()
        MyBase.New()
        Me._ShowColumnsHeader = True
        Me.select_last_row = True
        Me.m_intTableCommandID = 147
        Me.m_strTableName = "Menu_Item_43" & Chr(34)

        Me.m_objHistoryRecord = New FeedConversion_Struct
        ' Because the record size comes from the structure, adding or widening a field changes
        ' m_intRecordSize automatically.
        struct_size = SizeOf(Me.m_objHistoryRecord)
        DisposeObject(Me.m_objHistoryRecord)
        Me.m_intRecordSize = Me.struct_size

        Me.m_strListDBTableColumnsNames.AddRange(New String() {"BirdWeight", "DailyFeed", "FeedConversion"})

        Me.CreateHistoryDBTable()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' buff_index is set to zero once per block and never reset inside the loop, so the records
        ' are read back to back from conv_buf.
        Dim buff_index As Integer = 0
        For index = 0 To Me.m_intNofRecordsInBlock - 1

            ' A fresh structure for each record means no value carries over from the previous
            ' record.
            Me.m_objHistoryRecord = New FeedConversion_Struct

            ElementConverterA(conv_buf, Me.m_objHistoryRecord.GrowthDay, data_direction, buff_index)
            ElementConverterA(conv_buf, Me.m_objHistoryRecord.RecordIndex, data_direction, buff_index)

            ElementConverterA(conv_buf, Me.m_objHistoryRecord.BirdWeight, data_direction, buff_index)
            ElementConverterA(conv_buf, Me.m_objHistoryRecord.FeedConversion, data_direction, buff_index)
            ElementConverterA(conv_buf, Me.m_objHistoryRecord.DailyFeed, data_direction, buff_index)

            ' After the loop this holds the RecordIndex of the last record in the block.
            Me.m_intCurrentPCIndex = Me.m_objHistoryRecord.RecordIndex

            Me.AddReceivedRecordToDB()

            DisposeObject(Me.m_objHistoryRecord)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) _
            As Boolean
        Dim index As Integer

        For index = 0 To Me.m_strListLanguageColumnsNames.Count - 1
            dg_display.TheDataGrid.Columns(index).HeaderText = _
                    Me.m_strListLanguageColumnsNames(index)
            dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Column 1 shows two decimals for kilograms and three decimals for any other weight unit.
        If Me.WeightUnit = WeightUnits.Kg Then
            dg_display.ColumnFormat(1) = "{0:0.00}"
        Else
            dg_display.ColumnFormat(1) = "{0:0.000}"
        End If
        dg_display.ColumnFormat(2) = "{0:0}"
        dg_display.ColumnFormat(3) = "{0:0.00}"

        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Protected Overrides Sub SetLanguageColumns()
        Dim column_index As Integer

        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        ' Count - 2 stops one name short. With the three names above the loop runs for 0 and 1
        ' only, giving the keys PP_P_Feed_Conversion0 and PP_P_Feed_Conversion1.
        For column_index = 0 To Me.m_strListDBTableColumnsNames.Count - 2
            Me.m_strListLanguageColumnsNames.Add(Me.Language("PP_P_Feed_Conversion" & _
                                                             column_index))
        Next

        ' The header list is stored under the table name so it can be looked up by that name.
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, _
                                                   Me.m_strListLanguageColumnsNames)
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow

        Me.m_objTableRecordToAdd("GrowthDay") = Me.m_objHistoryRecord.GrowthDay
        Me.m_objTableRecordToAdd("RecordIndex") = Me.m_objHistoryRecord.RecordIndex

        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd("RecordIndex")))

        ' The raw weight is in thousandths, so 2500 becomes 2.5 before WeightToViewNoFormat
        ' converts it to the view unit.
        Me.m_objTableRecordToAdd("BirdWeight") = _
            Me.WeightToViewNoFormat(Me.m_objHistoryRecord.BirdWeight / 1000%)

        ' The value -1 marks a missing ratio and is replaced by the localized "PP_na" text. Any
        ' other value is in ten-thousandths, so 17500 becomes 1.75.
        Me.m_objTableRecordToAdd("FeedConversion") = _
            IIf(Me.m_objHistoryRecord.FeedConversion = -1%, Me.Language("PP_na"), _
                Me.m_objHistoryRecord.FeedConversion / 10000%)

        ' Daily feed arrives in tenths. For example, 1234 gives 123.4, is converted to the view
        ' unit, rounded to zero decimals and truncated by Fix to a whole number.
        Me.m_objTableRecordToAdd("DailyFeed") = _
            Fix(RoundNumber(Me.WeightToViewNoFormat(Me.m_objHistoryRecord.DailyFeed / 10%), 0%))

        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)

        DisposeObject(Me.m_objTableRecordToAdd)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, _
                                        ByVal file_path As String, _
                                        ByVal form_title As String) As Boolean

        Dim local_dt As New DataTable


        ' The chart gets its own copy of the data, so charting does not touch the grid's table.
        local_dt = dg_table.GetDataTable.Copy

        Me.m_objChart = New ZalviNo.Chart(local_dt, form_title, file_path, _
                                              Me.TableCaption, 12%, 0)

        Me.m_objChart.Language = Me.LangCollection

        ' Both settings are made before InitializeChart and ShowChart run.
        Me.m_objChart.AllowUpdateChart = False
        Me.m_objChart.AxisYInterval = 0

        Me.m_objChart.InitializeChart()
        Me.m_objChart.ShowChart()

        Return True
    End Function

    Protected Overrides Sub SaveHistoryTableDatabase()

    End Sub

End Class
