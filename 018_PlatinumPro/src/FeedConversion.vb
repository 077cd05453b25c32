Imports DalnoMex
Imports DalnoMex.Utilities
Imports DalnoMex.datagridDisplay.cDataGridDisplay
Imports DalnoMex.datagridTable.cDataGridTable
Imports DalnoMex.cHistoryTableClass
Imports System.Runtime.InteropServices

''' <summary>
''' Feed history table with one row per growth day: bird weight, daily feed and feed conversion.
''' Records go straight into the DataTable without a queue.
''' </summary>
Public Class FeedConversion
    Inherits cPlatinumProHistoryTable

#Region "Data Structure Definition"
    ''' <summary>
    ''' Pack=1 keeps the fields back to back with no padding: 2+2+2+4+4 = 14 bytes per record.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
   Private Structure FeedConversion_Struct
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        Dim BirdWeight As UShort
        Dim FeedConversion As Integer
        Dim DailyFeed As UInteger
    End Structure
#End Region
    Sub New()
        _ShowColumnsHeader = True
        select_last_row = True
        m_intTableCommandID = 147
        m_strTableName = "Menu_Item_43"""
        m_objHistoryRecord = New FeedConversion_Struct
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        m_intRecordSize = struct_size
        m_strListDBTableColumnsNames.AddRange({"BirdWeight", "DailyFeed", "FeedConversion"})

        ' Must run after the column names are added, so that the table is built with these
        ' three columns.
        CreateHistoryDBTable()

        ' This instance only measured the record size. CopyData creates a new one for every
        ' record.
        DisposeObject(m_objHistoryRecord)
    End Sub

    ''' <summary>
    ''' get the data from the controller (from the given index and the convertor)
    ''' to the structure
    ''' and from the structure into the DB
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Set once per block, not per record, so each record is read where the previous one
        ' ended.
        Dim index As Integer = 0

        For i As Integer = 0 To m_intNofRecordsInBlock - 1

            m_objHistoryRecord = New FeedConversion_Struct

            ' The call order follows the field order of FeedConversion_Struct. Changing it
            ' shifts which bytes land in which field.
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.BirdWeight, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.FeedConversion, data_direction, index)
            ElementConverterA(conv_buf, m_objHistoryRecord.DailyFeed, data_direction, index)

            ' copy the data from the received record structure to the DB (DataTable) - to accumulate the data 
            ' before it will be displayed
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            AddReceivedRecordToDB()

            DisposeObject(m_objHistoryRecord)

        Next

    End Sub


    ''' <summary>
    ''' prepare the header columns ,format and other properties for displaying the datagrid
    ''' </summary>
    ''' <param name="dg_display"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim j As Integer

        For j = 0 To m_strListLanguageColumnsNames.Count - 1
            dg_display.TheDataGrid.Columns(j).HeaderText = m_strListLanguageColumnsNames(j)
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next


        If WeightUnit = WeightUnits.lbs Then
            ' Indexes 1 to 3 follow the AddRange order in New. Reordering that list means
            ' changing these indexes too.
            dg_display.ColumnFormat(1) = "{0:0.00}" ' bird weight (lbs)
        Else
            dg_display.ColumnFormat(1) = "{0:0.000}" ' bird weight (kgs)
        End If

        dg_display.ColumnFormat(2) = "{0:0}"    'daily feed
        dg_display.ColumnFormat(3) = "{0:0.00}" 'feed conversion

        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function


    ''' <summary>
    ''' Add the current received record to the table in the database 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub AddReceivedRecordToDB()

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

        m_objTableRecordToAdd.Item("GrowthDay") = m_objHistoryRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objHistoryRecord.RecordIndex

        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        ' The raw weight is divided by 1000 before unit conversion, e.g. 2450 becomes 2.45
        ' (shown as 2.450 in kg).
        m_objTableRecordToAdd.Item("BirdWeight") = WeightToViewNoFormat(m_objHistoryRecord.BirdWeight / 1000)

        ' -1 marks a missing value and shows the translated "PP_na" text. Other values are
        ' divided by 10000, e.g. 17500 gives 1.75. IIf evaluates both branches, so the
        ' language lookup runs for every row.
        m_objTableRecordToAdd("FeedConversion") = IIf(m_objHistoryRecord.FeedConversion = -1, Language("PP_na"), m_objHistoryRecord.FeedConversion / 10000)

        ' The raw feed is divided by 10, converted to the display unit and rounded to a whole
        ' number, e.g. 12345 gives 1234.5 before conversion.
        m_objTableRecordToAdd.Item("DailyFeed") = Fix(RoundNumber(WeightToViewNoFormat(m_objHistoryRecord.DailyFeed / 10), 0))

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objTableRecordToAdd)

    End Sub
    
    ''' <summary>
    ''' do not save table to database - no nee - because this is not repot table and there is no export option
    '''   so there is no need to save it to a file
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SaveHistoryTableDatabase()

        'do not save – no need

    End Sub
    ''' <summary>
    ''' set the language columns depends on the language keys list
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SetLanguageColumns()

        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()

        ' Builds one header key fewer than the DB column names: PP_P_Feed_Conversion0,
        ' PP_P_Feed_Conversion1 and so on.
        For i As Integer = 0 To m_strListDBTableColumnsNames.Count - 2
            ' list of keys with defining from the language file - (include space,measure unit).with "_" only!!
            Me.m_strListLanguageColumnsNames.Add(Me.Language("PP_P_Feed_Conversion" & i))

        Next

        'add the list into the table list
        Me.m_strKeyListLanguageColumnsNames.Add(Me.m_strTableName, m_strListLanguageColumnsNames)
    End Sub

End Class
