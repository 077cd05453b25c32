' Stores daily hopper-consumption history in a table with a date column and one column per feed
' line, up to four. Lines_Qty must be set before InitializeTable, which builds the column list
' from it, sizes the record and creates the table. For table version 3, CopyData reads each record
' into a HopperConsumption_Struct and queues it. AddReceivedRecordToDB then writes one queued
' record per call, with its date and only the first Lines_Qty hopper amounts. Other versions read
' nothing and get no grid layout.
Imports DalnoMex.Utilities
Imports DalnoMex
Imports ZalviNo
Imports SolnoLio

Public Class HistoryHopperConsumption
    Inherits cHistoryTable

    Protected m_ByteRFS6LineQty As Byte
    Private Const NUM_OF_HOPPER As Integer = 4
    Protected m_intOffset As Integer

    Property Lines_Qty As Byte
        Get
            Return m_ByteRFS6LineQty
        End Get
        Set(value As Byte)
            m_ByteRFS6LineQty = value
        End Set
    End Property

    Public Sub New()
        _ShowColumnsHeader = True
        m_strTableName = "Hopper Consumption"
        select_last_row = True
        ' struct_size is set in InitializeTable, which assigns m_intRecordSize again after
        ' computing it.
        m_intRecordSize = struct_size
        m_intTableCommandID = 24
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strListDBTableColumnsNames.Remove("GrowthDay")
        ' Every record is stored with its date, whatever the line count (0 where the controller's
        ' version reads none).
        m_strListDBTableColumnsNames.Add("Date")

        ' A line count outside 1 to 4 adds no hopper columns, leaving only the date.
        Select Case m_ByteRFS6LineQty
            Case 1
                m_strListDBTableColumnsNames.AddRange(New String() {"Hopper1"})
            Case 2
                m_strListDBTableColumnsNames.AddRange(New String() {"Hopper1", "Hopper2"})
            Case 3
                m_strListDBTableColumnsNames.AddRange(New String() {"Hopper1", "Hopper2", "Hopper3"})
            Case 4
                m_strListDBTableColumnsNames.AddRange(New String() {"Hopper1", "Hopper2", "Hopper3", "Hopper4"})
        End Select

        ' The record always carries four hopper slots, whatever the line count, so its size does
        ' not change with Lines_Qty.
        m_objHistoryRecord = New HopperConsumption_Struct(NUM_OF_HOPPER)
        struct_size = sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)
        ' The table is created only after the column list is final.
        CreateHistoryDBTable()

        m_intRecordSize = struct_size

        ' Header names are built last, so there is one for each column added above.
        SetLanguageColumns()
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        If Table_Version = 3 Then CopyDataVer3(data_direction)
    End Sub

    Private Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim Conv_Offset As Short = 0

        Try
            For i As Short = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New HopperConsumption_Struct(NUM_OF_HOPPER)

                ' Fields are converted in this order through the shared Conv_Offset. All four
                ' hopper slots are converted even with fewer lines, so each record spans the same
                ' bytes.
                ElementConverter(conv_buf, m_objHistoryRecord.Ddate, data_direction, Conv_Offset, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, Conv_Offset, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Daily_Feed, data_direction, Conv_Offset, IsBigEndian)

                ElementConverter(conv_buf, m_objHistoryRecord.Hopper(0), data_direction, Conv_Offset, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Hopper(1), data_direction, Conv_Offset, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Hopper(2), data_direction, Conv_Offset, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Hopper(3), data_direction, Conv_Offset, IsBigEndian)

                ElementConverter(conv_buf, m_objHistoryRecord.Total_Qty, data_direction, Conv_Offset, IsBigEndian)

                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)

                DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            DisposeObject(m_objHistoryRecord)
            Throw
        Finally
        End Try 'try catch
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 3 Then Return DisplayDataGridVer3(dg_display)
        Return True
    End Function
    Private Function DisplayDataGridVer3(ByRef dg_display As datagridDisplay) As Boolean
        ' Every language name but the last gets a column, each 100 wide and centred, headed by the
        ' name at the same position.
        For col As Integer = 0 To m_strListLanguageColumnsNames.Count - 2
            dg_display.ColumnWidth(col) = 100
            dg_display.TheDataGrid.Columns(col).HeaderText = m_strListLanguageColumnsNames(col)
            dg_display.ColumnAlignment(col) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next col
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' One date column plus one per line, so three lines give four columns.
        m_intTableTotalColumns = 1 + m_ByteRFS6LineQty
        m_intTableTotalRows = m_intCurrentControllerIndex

    End Sub
    Private Sub UpdateDataGridVer3(ByRef dg_table As datagridTable)
        'add record to help arrays of table+graph
        MyBase.UpdateHelpArray(dg_table)
    End Sub

#Region "DB"
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim hopperQty As Object
        m_objQueueRecord = m_objRecordsQueue.Dequeue()

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        ' The DOS-format date is stored as a short date string, which follows the current culture.
        m_objTableRecordToAdd.Item("Date") = FromIntToDate_DosFormat(m_objQueueRecord.Ddate).ToShortDateString

        ' Only Lines_Qty hoppers are written, into Hopper1 to HopperN; with a count of 0 the range
        ' is 0 To -1 and none are written.
        For hopper = 0 To m_ByteRFS6LineQty - 1
            hopperQty = m_objQueueRecord.hopper(hopper)
            ' The format gives a whole number with no decimals, so 125 becomes '125'.
            m_objTableRecordToAdd.Item("Hopper" & (hopper + 1).ToString) = String.Format("{0:0}", hopperQty)
        Next

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)

    End Sub
#End Region

    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        'add columns语言名
        Dim col_name As String = "RFS6_His_HopperConsumption_Col"
        ' One key per column: RFS6_His_HopperConsumption_Col plus its position.
        For col As Integer = 0 To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language(col_name & col).ToString)
        Next

        'add collection of the language of the current table to the global language collection ID list that is going to be added to the existing Global language collection 
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

#Region "Structures"
    Structure HopperConsumption_Struct
        Dim Ddate As UInt16 'D_Date 
        Dim RecordIndex As UInt16
        Dim Daily_Feed As Int16
        Dim Hopper() As Short
        Dim Total_Qty As UInt32
        Public Sub New(ByVal NUM_OF_HOPPER As Short)
            ReDim Hopper(0 To NUM_OF_HOPPER - 1)
        End Sub
    End Structure
#End Region

End Class
