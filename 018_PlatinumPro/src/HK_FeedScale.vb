' Holds one feed scale hot key record: a weight followed by single-byte status, hopper,
' intermediate, auger, valve and alarm fields, plus Active and Interlock when the memory version
' is 20 or higher. CopyData moves the fields between conv_buf and m_structHK in one fixed order,
' for either direction. SetRowsAndColsNum sizes the grid to 10 or 12 rows by the same version
' test. ConvertDataFromStructureToDataTable then writes a label and a translated value into each
' row, looking each value up by a language key built from a prefix and the raw byte.
Imports DalnoMex
Public Class HK_FeedScale
    Inherits cPlatinumProTable

    ''' <summary>
    ''' CopyData transfers the fields in the order they are declared here, but the display reorders
    ''' them and puts Status above Weight.
    ''' </summary>
    Private Structure HK_FeedScaleStruct
        Dim Weight As Single
        Dim Status As Byte
        Dim Hopper As Byte
        Dim Intermediate As Byte
        Dim Auger_1 As Byte
        Dim Auger_2 As Byte
        Dim Auger_3 As Byte
        Dim Auger_4 As Byte
        Dim Valve As Byte
        Dim Alarm As Byte

        ''' <summary>
        ''' CopyData fills Active and Interlock only when MemoryVersion is at least 20; on older
        ''' versions it leaves them untouched.
        ''' </summary>
        Dim Active As Byte
        Dim Interlock As Byte

    End Structure

    Private m_structHK As HK_FeedScaleStruct
    Sub New()
        m_intTableCommandID = 287
        Me._ShowColumnsHeader = False
        ' The record size comes from the whole structure, Active and Interlock included.
        struct_size = Utilities.sizeof(m_structHK)
        m_intRecordSize = struct_size

    End Sub

    ''' <summary>
    ''' Moves each field between conv_buf and m_structHK in the given direction. len starts at 1 and
    ''' is handed to every call in turn, so the call order is the buffer layout, and reordering the
    ''' calls would misplace every later field.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim len As Int32 = 1
        Utilities.ElementConverterA(conv_buf, m_structHK.Weight, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Status, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Hopper, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Intermediate, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Auger_1, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Auger_2, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Auger_3, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Auger_4, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Valve, data_direction, len)
        Utilities.ElementConverterA(conv_buf, m_structHK.Alarm, data_direction, len)

        ' These two bytes are present only from memory version 20, which matches the 12-row grid
        ' chosen in SetRowsAndColsNum.
        If Me.MemoryVersion >= 20 Then
            Utilities.ElementConverterA(conv_buf, m_structHK.Active, data_direction, len)
            Utilities.ElementConverterA(conv_buf, m_structHK.Interlock, data_direction, len)
        End If

    End Sub

    ''' <summary>
    ''' Labels go in column 0, aligned left, and values in column 1, centered. The grid is made
    ''' read-only and True is always returned.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' The row count follows the same version-20 test as CopyData: 12 rows when Active and
        ' Interlock are present, otherwise 10.
        If Me.MemoryVersion >= 20 Then
            m_intTableTotalRows = 12
        Else
            m_intTableTotalRows = 10
        End If

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        ' The layout is chosen by Table_Version, not MemoryVersion. Version 1 shows the ten
        ' original rows, and every other version puts Active and Interlock at rows 7 and 8,
        ' pushing the hopper sensor, intermediate and alarm rows down to 9 through 11.
        Select Case Table_Version
            Case 1
                dg_table(0, 0) = Language("m_structHK_FeedScale.Status")
                dg_table(1, 0) = Language("m_structHK_FeedScale.Weight")
                dg_table(2, 0) = Language("m_structHK_FeedScale.Auger1")
                dg_table(3, 0) = Language("m_structHK_FeedScale.Auger2")
                dg_table(4, 0) = Language("m_structHK_FeedScale.Auger3")
                dg_table(5, 0) = Language("m_structHK_FeedScale.Auger4")
                dg_table(6, 0) = Language("m_structHK_FeedScale.Valve")
                dg_table(7, 0) = Language("m_structHK_FeedScale.HooperSensor")
                dg_table(8, 0) = Language("m_structHK_FeedScale.Intermediate")
                dg_table(9, 0) = Language("m_structHK_FeedScale.Alarm")

                ' The value text comes from a language key built from a prefix and the raw byte;
                ' for example, Status 2 looks up HK_FeedScaleStatus2.
                dg_table(0, 1) = Language("HK_FeedScaleStatus" & m_structHK.Status)

                dg_table(1, 1) = WeightToView(m_structHK.Weight, False)

                dg_table(2, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Auger_1)
                dg_table(3, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Auger_2)
                dg_table(4, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Auger_3)
                dg_table(5, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Auger_4)
                dg_table(6, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Valve)
                ' Hopper and Intermediate use the open/close key family, while the augers, valve
                ' and alarm use off/on.
                dg_table(7, 1) = Language("HK_FeedScaleOpenClose" & m_structHK.Hopper)
                dg_table(8, 1) = Language("HK_FeedScaleOpenClose" & m_structHK.Intermediate)

                dg_table(9, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Alarm)
            Case Else
                dg_table(0, 0) = Language("m_structHK_FeedScale.Status")
                dg_table(1, 0) = Language("m_structHK_FeedScale.Weight")
                dg_table(2, 0) = Language("m_structHK_FeedScale.Auger1")
                dg_table(3, 0) = Language("m_structHK_FeedScale.Auger2")
                dg_table(4, 0) = Language("m_structHK_FeedScale.Auger3")
                dg_table(5, 0) = Language("m_structHK_FeedScale.Auger4")
                dg_table(6, 0) = Language("m_structHK_FeedScale.Valve")
                dg_table(7, 0) = Language("m_structHK_FeedScale.Active")
                dg_table(8, 0) = Language("m_structHK_FeedScale.Interlock")
                dg_table(9, 0) = Language("m_structHK_FeedScale.HooperSensor")
                dg_table(10, 0) = Language("m_structHK_FeedScale.Intermediate")
                dg_table(11, 0) = Language("m_structHK_FeedScale.Alarm")


                dg_table(0, 1) = Language("HK_FeedScaleStatus" & m_structHK.Status)

                dg_table(1, 1) = WeightToView(m_structHK.Weight, False)

                dg_table(2, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Auger_1)
                dg_table(3, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Auger_2)
                dg_table(4, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Auger_3)
                dg_table(5, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Auger_4)
                dg_table(6, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Valve)

                dg_table(7, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Active)
                ' Interlock uses the open/close keys, while Active uses off/on.
                dg_table(8, 1) = Language("HK_FeedScaleOpenClose" & m_structHK.Interlock)
                dg_table(9, 1) = Language("HK_FeedScaleOpenClose" & m_structHK.Hopper)
                dg_table(10, 1) = Language("HK_FeedScaleOpenClose" & m_structHK.Intermediate)

                dg_table(11, 1) = Language("HK_FeedScaleOffOn" & m_structHK.Alarm)

        End Select
 
    End Sub

End Class
