' Reads a feed-scale status record from the controller and shows it as a read-only two-column grid
' of label and value. The constructor sizes the record from the structure, marks the table for
' refreshing and hides column headers. CopyData unpacks the buffer into the structure.
' ConvertDataFromStructureToDataTable turns each field into a localized label and value, and no
' edit-handling method is overridden here.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio

Public Class HK_FeedScale
    Inherits cPlatinumTable
    Protected Structure HK_FeedScale_Struct

        Dim Weight As Single

        Dim Status As Byte

        Dim HooperSensor As Byte

        Dim Intermediate As Byte

        Dim Auger1 As Byte

        Dim Auger2 As Byte

        Dim Auger3 As Byte

        Dim Valve As Byte

        Dim Alarm As Byte

    End Structure

    Protected m_structHK_FeedScale As HK_FeedScale_Struct

    Sub New()
        m_intTableCommandID = 172
        m_structHK_FeedScale = New HK_FeedScale_Struct
        ' The record size follows the structure's size, so adding or removing a field changes
        ' m_intRecordSize too.
        struct_size = [sizeof](m_structHK_FeedScale)
        m_intRecordSize = struct_size
        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object,
                              Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub


    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Integer
        ' Starts at buffer index 1 and takes the fields in declaration order, Weight first. The
        ' converter is handed i on each call, so reordering these calls changes which bytes land
        ' in which field.
        i = 1

        ElementConverterA(conv_buf, m_structHK_FeedScale.Weight, data_direction, i)

        ElementConverterA(conv_buf, m_structHK_FeedScale.Status, data_direction, i)

        ElementConverterA(conv_buf, m_structHK_FeedScale.HooperSensor, data_direction, i)

        ElementConverterA(conv_buf, m_structHK_FeedScale.Intermediate, data_direction, i)

        ElementConverterA(conv_buf, m_structHK_FeedScale.Auger1, data_direction, i)

        ElementConverterA(conv_buf, m_structHK_FeedScale.Auger2, data_direction, i)

        ElementConverterA(conv_buf, m_structHK_FeedScale.Auger3, data_direction, i)

        ElementConverterA(conv_buf, m_structHK_FeedScale.Valve, data_direction, i)

        ElementConverterA(conv_buf, m_structHK_FeedScale.Alarm, data_direction, i)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter


        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 9


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Rows are listed in a different order from the structure, with Status first and Weight
        ' second. This block and the next must keep the same row for each field.
        dg_table(0, 0) = Language.Item("m_structHK_FeedScale.Status")
        dg_table(1, 0) = Language.Item("m_structHK_FeedScale.Weight")
        dg_table(2, 0) = Language.Item("m_structHK_FeedScale.Auger1")
        dg_table(3, 0) = Language.Item("m_structHK_FeedScale.Auger2")
        dg_table(4, 0) = Language.Item("m_structHK_FeedScale.Auger3")
        dg_table(5, 0) = Language.Item("m_structHK_FeedScale.Valve")
        dg_table(6, 0) = Language.Item("m_structHK_FeedScale.HooperSensor")
        dg_table(7, 0) = Language.Item("m_structHK_FeedScale.Intermediate")
        dg_table(8, 0) = Language.Item("m_structHK_FeedScale.Alarm")

        ' Each code is appended to a key prefix, so a Status of 2 looks up 'HK_FeedScaleStatus2'.
        ' Valve shares the auger texts, the two sensors use open/close texts and Alarm uses off/on
        ' texts.
        dg_table(0, 1) = Language.Item("HK_FeedScaleStatus" & m_structHK_FeedScale.Status)
        dg_table(1, 1) = WeightToView(m_structHK_FeedScale.Weight, False)
        dg_table(2, 1) = Language.Item("HK_FeedScaleAuger" & m_structHK_FeedScale.Auger1)
        dg_table(3, 1) = Language.Item("HK_FeedScaleAuger" & m_structHK_FeedScale.Auger2)
        dg_table(4, 1) = Language.Item("HK_FeedScaleAuger" & m_structHK_FeedScale.Auger3)
        dg_table(5, 1) = Language.Item("HK_FeedScaleAuger" & m_structHK_FeedScale.Valve)
        dg_table(6, 1) = Language.Item("HK_FeedScaleOpenClose" & m_structHK_FeedScale.HooperSensor)
        dg_table(7, 1) = Language.Item("HK_FeedScaleOpenClose" & m_structHK_FeedScale.Intermediate)
        dg_table(8, 1) = Language.Item("HK_FeedScaleOffOn" & m_structHK_FeedScale.Alarm)



    End Sub

End Class
