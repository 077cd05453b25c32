' Keeps one controller settings table in a single nested object and moves it between a conversion
' buffer and an editable grid. CopyData passes each of the thirteen fields, in a fixed order and
' in the requested direction, to Utilities.ElementConverterA along with conv_buf.
' ConvertDataFromStructureToDataTable builds the grid through UpdateDataGrid and records which
' rows are section titles and which need one-decimal formatting. PrepareGridForDisplay applies
' those records, so it must run after the conversion. UpdateStruct reads edited values back by the
' key strings stored in each row. Which rows exist depends on m_intMemoryVersion and
' m_objProgramSetup.AdvanceFeed.
Imports DalnoMex
Imports DevicesGroupsManager
Imports System.Windows.Forms

Public Class Sys_WaterAndFeed_Breeder
    Inherits cPlatinumProTable



    ''' <summary>
    ''' Plain holder for the thirteen transferred values. It is a class, so it is passed by
    ''' reference: the properties, CopyData, UpdateDataGrid and UpdateStruct all work on the one
    ''' instance held in WaterAndFeedBreeder.
    ''' </summary>
    Public Class SetWaterAndFeed_Breeder_Struct

        ''' <summary>
        ''' The grid shows this value through DiffToView and reads it back through DiffToTransmit.
        ''' Its row is the only one given one-decimal formatting.
        ''' </summary>
        Public TargetOffset As Single
        ''' <summary>
        ''' TargetFrom, TargetTo and the four Line values are shown with FromNumToTime and read back
        ''' with FromTimeToNum.
        ''' </summary>
        Public TargetFrom As Short
        Public TargetTo As Short
        Public LineDown1 As Short
        Public LineDown2 As Short
        Public LineUp1 As Short
        Public LineUp2 As Short
        ''' <summary>
        ''' The six cycle values are shown as raw numbers and read back through CUInt.
        ''' </summary>
        Public WaterCycleOn As UShort
        Public WaterCycleOff As UShort
        Public FeederCycleOn As UShort
        Public FeederCycleOff As UShort
        Public AugerCycleOn As UShort
        Public AugerCycleOff As UShort

    End Class

    ''' <summary>
    ''' Assigned in New. Each property below is a straight pass-through to this object, so writing
    ''' the field member or the property changes the same value.
    ''' </summary>
    Public WaterAndFeedBreeder As SetWaterAndFeed_Breeder_Struct
    Public Property TargetOffset() As Single
        Get
            Return WaterAndFeedBreeder.TargetOffset
        End Get
        Set(ByVal value As Single)
            WaterAndFeedBreeder.TargetOffset = value
        End Set
    End Property

    Public Property TargetFrom() As Short
        Get
            Return WaterAndFeedBreeder.TargetFrom
        End Get
        Set(ByVal value As Short)
            WaterAndFeedBreeder.TargetFrom = value
        End Set
    End Property

    Public Property TargetTo() As Short
        Get
            Return WaterAndFeedBreeder.TargetTo
        End Get
        Set(ByVal value As Short)
            WaterAndFeedBreeder.TargetTo = value
        End Set
    End Property

    Public Property LineDown1() As Short
        Get
            Return WaterAndFeedBreeder.LineDown1
        End Get
        Set(ByVal value As Short)
            WaterAndFeedBreeder.LineDown1 = value
        End Set
    End Property

    Public Property LineDown2() As Short
        Get
            Return WaterAndFeedBreeder.LineDown2
        End Get
        Set(ByVal value As Short)
            WaterAndFeedBreeder.LineDown2 = value
        End Set
    End Property

    Public Property LineUp1() As Short
        Get
            Return WaterAndFeedBreeder.LineUp1
        End Get
        Set(ByVal value As Short)
            WaterAndFeedBreeder.LineUp1 = value
        End Set
    End Property

    Public Property LineUp2() As Short
        Get
            Return WaterAndFeedBreeder.LineUp2
        End Get
        Set(ByVal value As Short)
            WaterAndFeedBreeder.LineUp2 = value
        End Set
    End Property

    Public Property WaterCycleOn() As UShort
        Get
            Return WaterAndFeedBreeder.WaterCycleOn
        End Get
        Set(ByVal value As UShort)
            WaterAndFeedBreeder.WaterCycleOn = value
        End Set
    End Property

    Public Property WaterCycleOff() As UShort
        Get
            Return WaterAndFeedBreeder.WaterCycleOff
        End Get
        Set(ByVal value As UShort)
            WaterAndFeedBreeder.WaterCycleOff = value
        End Set
    End Property

    Public Property FeederCycleOn() As UShort
        Get
            Return WaterAndFeedBreeder.FeederCycleOn
        End Get
        Set(ByVal value As UShort)
            WaterAndFeedBreeder.FeederCycleOn = value
        End Set
    End Property

    Public Property FeederCycleOff() As UShort
        Get
            Return WaterAndFeedBreeder.FeederCycleOff
        End Get
        Set(ByVal value As UShort)
            WaterAndFeedBreeder.FeederCycleOff = value
        End Set
    End Property

    Public Property AugerCycleOn() As UShort
        Get
            Return WaterAndFeedBreeder.AugerCycleOn
        End Get
        Set(ByVal value As UShort)
            WaterAndFeedBreeder.AugerCycleOn = value
        End Set
    End Property

    Public Property AugerCycleOff() As UShort
        Get
            Return WaterAndFeedBreeder.AugerCycleOff
        End Get
        Set(ByVal value As UShort)
            WaterAndFeedBreeder.AugerCycleOff = value
        End Set
    End Property

    Protected header_rows As Byte()
    ''' <summary>
    ''' Row indexes of section title rows. ConvertDataFromStructureToDataTable rebuilds this list on
    ''' every call, and PrepareGridForDisplay reads it to style those rows.
    ''' </summary>
    Protected header_rows_list As New List(Of Integer)
    Protected combo_rows As New List(Of Object)
    ''' <summary>
    ''' Row indexes whose value cell gets one-decimal formatting. The indexes are stored boxed as
    ''' Object, which is why PrepareGridForDisplay converts each one with CInt.
    ''' </summary>
    Protected Decimal_rows As New List(Of Object)

    Public Sub New()
        ' Identifies this table to the base class. UpdateStruct also passes it to the error log
        ' when reading the grid fails.
        m_intTableCommandID = 238
        WaterAndFeedBreeder = New SetWaterAndFeed_Breeder_Struct
        enable_send_to = True
        _ShowColumnsHeader = False
    End Sub

    ''' <summary>
    ''' The same call sequence handles both directions, so the order of the lines fixes which
    ''' position in conv_buf belongs to which field. Moving, adding or removing a line changes the
    ''' mapping for reading and writing alike. All thirteen fields are always passed, whatever rows
    ''' the grid shows.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The count of 1 is passed to every call, so each field is handled as a single element
        ' rather than an array.
        Dim elements_count As Integer = 1
        With WaterAndFeedBreeder
            Utilities.ElementConverterA(conv_buf, .TargetOffset, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .TargetFrom, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .TargetTo, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .LineDown1, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .LineDown2, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .LineUp1, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .LineUp2, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .WaterCycleOn, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .WaterCycleOff, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .FeederCycleOn, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .FeederCycleOff, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .AugerCycleOn, data_direction, elements_count)
            Utilities.ElementConverterA(conv_buf, .AugerCycleOff, data_direction, elements_count)
        End With
    End Sub


    ''' <summary>
    ''' Depends on header_rows_list and Decimal_rows having been filled by
    ''' ConvertDataFromStructureToDataTable. If called earlier, both lists are empty and only the
    ''' column alignment and read-only setting take effect.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Column 0 holds the translated labels, so users can only edit the value column.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim i As Integer

        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next

        For i = 0 To Decimal_rows.Count - 1
            ' With the format "{0:0.0}", a value of 3 shows as 3.0 and 2.5 shows as 2.5.
            dg_display.CellFormat(CInt(Decimal_rows(i)), 1) = "{0:0.0}"
        Next

        Return True
    End Function

    ''' <summary>
    ''' Five columns are allocated, but only the first two, label and value, are displayed.
    ''' UpdateDataGrid fills columns 2 and 3 with the lookup key and the row index.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2
    End Sub


    ''' <summary>
    ''' Rebuilds the whole grid from the current structure and records its row count for the base
    ''' class before calling UpdateHelpArray.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim row_num As Integer = 0
        Dim combo_row_index As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0
        ' UpdateDataGrid only inserts into these lists. Without clearing them first, a second
        ' conversion would add its rows on top of the old entries.
        header_rows_list.Clear()
        Decimal_rows.Clear()
        UpdateDataGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        ' row_num finishes as the number of rows written. For example, when AdvanceFeed is False
        ' this gives 18 rows: 4 target rows, 5 feed-line rows and three groups of 3 cycle rows.
        m_intTableTotalRows = row_num
        MyBase.UpdateHelpArray(dg_table)
    End Sub


    ''' <summary>
    ''' Appends rows in display order. Each value row puts the label in column 0, the displayed
    ''' value in column 1, the lookup key in column 2 and the row index in column 3. Every row
    ''' starts with AddRow and ends with exactly one row_num.increase, so row_num always indexes the
    ''' row just added. Title rows get only a label and are listed in header_rows_list. The ByRef
    ''' counters carry positions from section to section, so a new row only has to follow the same
    ''' AddRow, Item, increase pattern.
    ''' </summary>
    Protected Sub UpdateDataGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            ' The index is recorded before row_num advances on the next line, so the list holds
            ' the title row's own index, which is 0 here.
            header_rows_list.Insert(header_row_index.increase, row_num)
            .Item(row_num.increase, 0) = Language("WaterAndFeedBreeder.HeaderTaget").ToString.ToUpper()
            dg_table.AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.TargetFrom")
            .Item(row_num, 1) = FromNumToTime(WaterAndFeedBreeder.TargetFrom)
            ' This key string must match the name UpdateStruct passes to GetValueFromGridByName.
            ' Values are found by this key rather than by row position, so renaming one side
            ' breaks the read-back.
            .Item(row_num, 2) = "WaterAndFeedBreeder.TargetFrom"
            .Item(row_num, 3) = row_num.increase
            dg_table.AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.TargetTo")
            .Item(row_num, 1) = FromNumToTime(WaterAndFeedBreeder.TargetTo)
            .Item(row_num, 2) = "WaterAndFeedBreeder.TargetTo"
            .Item(row_num, 3) = row_num.increase
            dg_table.AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.TargetOffset")
            .Item(row_num, 1) = DiffToView(WaterAndFeedBreeder.TargetOffset)
            .Item(row_num, 2) = "WaterAndFeedBreeder.TargetOffset"
            ' This must come before the increase on the next line, so that Decimal_rows records
            ' this row (index 3) and not the one after it.
            Decimal_rows.Insert(Decimal_row_index.increase, row_num)
            .Item(row_num, 3) = row_num.increase

            'feed line
            dg_table.AddRow()
            header_rows_list.Insert(header_row_index.increase, row_num)
            .Item(row_num.increase, 0) = Language("WaterAndFeedBreeder.HeaderFeedLine").ToString.ToUpper()
            dg_table.AddRow()
            ' The grid order is LineDown1, LineUp1, LineDown2, LineUp2, while CopyData handles
            ' LineDown1, LineDown2, LineUp1, LineUp2. Looking values up by key keeps each one
            ' paired with its own field.
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.LineDown1")
            .Item(row_num, 1) = FromNumToTime(WaterAndFeedBreeder.LineDown1)
            .Item(row_num, 2) = "WaterAndFeedBreeder.LineDown1"
            .Item(row_num, 3) = row_num.increase
            dg_table.AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.LineUp1")
            .Item(row_num, 1) = FromNumToTime(WaterAndFeedBreeder.LineUp1)
            .Item(row_num, 2) = "WaterAndFeedBreeder.LineUp1"
            .Item(row_num, 3) = row_num.increase
            dg_table.AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.LineDown2")
            .Item(row_num, 1) = FromNumToTime(WaterAndFeedBreeder.LineDown2)
            .Item(row_num, 2) = "WaterAndFeedBreeder.LineDown2"
            .Item(row_num, 3) = row_num.increase
            dg_table.AddRow()
            .Item(row_num, 0) = Language("WaterAndFeedBreeder.LineUp2")
            .Item(row_num, 1) = FromNumToTime(WaterAndFeedBreeder.LineUp2)
            .Item(row_num, 2) = "WaterAndFeedBreeder.LineUp2"
            .Item(row_num, 3) = row_num.increase

            'water cycle
            dg_table.AddRow()
            ' With the rows above, the section titles so far sit at rows 0, 4 and 9. The feeder
            ' title follows at row 12, and the auger title, when present, at row 15.
            header_rows_list.Insert(header_row_index.increase, row_num)
            .Item(row_num.increase, 0) = Language("WaterAndFeedBreeder.HeaderWaterCycle").ToString.ToUpper()

            ' Both branches build the same rows with the same keys and values. They differ only in
            ' the label keys: versions above 21 use the ".Sec" variants.
            Select Case m_intMemoryVersion
                Case 0 To 21
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOn")
                    ' The cycle values go into the cell unconverted, so the number the user edits
                    ' is exactly what UpdateStruct passes to CUInt.
                    .Item(row_num, 1) = WaterAndFeedBreeder.WaterCycleOn
                    .Item(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOn"
                    .Item(row_num, 3) = row_num.increase
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOff")
                    .Item(row_num, 1) = WaterAndFeedBreeder.WaterCycleOff
                    .Item(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOff"
                    .Item(row_num, 3) = row_num.increase

                    'feeder cycle
                    dg_table.AddRow()
                    header_rows_list.Insert(header_row_index.increase, row_num)
                    .Item(row_num.increase, 0) = Language("WaterAndFeedBreeder.HeaderFeederCycle").ToString.ToUpper()
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOn")
                    .Item(row_num, 1) = WaterAndFeedBreeder.FeederCycleOn
                    .Item(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOn"
                    .Item(row_num, 3) = row_num.increase
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOff")
                    .Item(row_num, 1) = WaterAndFeedBreeder.FeederCycleOff
                    .Item(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOff"
                    .Item(row_num, 3) = row_num.increase

                    ' Auger rows are added only when AdvanceFeed is False. UpdateStruct tests the
                    ' same flag, so it never looks up keys that were not written.
                    If Not m_objProgramSetup.AdvanceFeed Then
                        dg_table.AddRow()
                        header_rows_list.Insert(header_row_index.increase, row_num)
                        .Item(row_num.increase, 0) = Language("WaterAndFeedBreeder.HeaderAugerCycle").ToString.ToUpper()
                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOn")
                        .Item(row_num, 1) = WaterAndFeedBreeder.AugerCycleOn
                        .Item(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOn"
                        .Item(row_num, 3) = row_num.increase
                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOff")
                        .Item(row_num, 1) = WaterAndFeedBreeder.AugerCycleOff
                        .Item(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOff"
                        .Item(row_num, 3) = row_num.increase
                    End If

                Case Else
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOn.Sec")
                    .Item(row_num, 1) = WaterAndFeedBreeder.WaterCycleOn
                    .Item(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOn"
                    .Item(row_num, 3) = row_num.increase
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.WaterCycleOff.Sec")
                    .Item(row_num, 1) = WaterAndFeedBreeder.WaterCycleOff
                    .Item(row_num, 2) = "WaterAndFeedBreeder.WaterCycleOff"
                    .Item(row_num, 3) = row_num.increase


                    'feeder cycle
                    dg_table.AddRow()
                    header_rows_list.Insert(header_row_index.increase, row_num)
                    .Item(row_num.increase, 0) = Language("WaterAndFeedBreeder.HeaderFeederCycle").ToString.ToUpper()
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOn.Sec")
                    .Item(row_num, 1) = WaterAndFeedBreeder.FeederCycleOn
                    .Item(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOn"
                    .Item(row_num, 3) = row_num.increase
                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("WaterAndFeedBreeder.FeederCycleOff.Sec")
                    .Item(row_num, 1) = WaterAndFeedBreeder.FeederCycleOff
                    .Item(row_num, 2) = "WaterAndFeedBreeder.FeederCycleOff"
                    .Item(row_num, 3) = row_num.increase

                    ' This is the same AdvanceFeed test as in the versions 0 to 21 branch, so the
                    ' row layout and count are identical across versions.
                    If Not m_objProgramSetup.AdvanceFeed Then

                        dg_table.AddRow()
                        header_rows_list.Insert(header_row_index.increase, row_num)
                        .Item(row_num.increase, 0) = Language("WaterAndFeedBreeder.HeaderAugerCycle").ToString.ToUpper()
                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOn.Sec")
                        .Item(row_num, 1) = WaterAndFeedBreeder.AugerCycleOn
                        .Item(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOn"
                        .Item(row_num, 3) = row_num.increase
                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("WaterAndFeedBreeder.AugerCycleOff.Sec")
                        .Item(row_num, 1) = WaterAndFeedBreeder.AugerCycleOff
                        .Item(row_num, 2) = "WaterAndFeedBreeder.AugerCycleOff"
                        .Item(row_num, 3) = row_num.increase
                    End If


            End Select

        End With

    End Sub


    ''' <summary>
    ''' Reverses the conversions UpdateDataGrid applied, reading each value by its column-2 key and
    ''' storing it in WaterAndFeedBreeder. The fields are assigned one at a time in grid order.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            With dg_table
                ' FromTimeToNum undoes the FromNumToTime display conversion used for this value
                ' and the four Line values.
                WaterAndFeedBreeder.TargetFrom = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetFrom", 0, 0, Nothing))
                WaterAndFeedBreeder.TargetTo = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetTo", 0, 0, Nothing))
                ' DiffToTransmit undoes the DiffToView display conversion applied to the
                ' one-decimal offset row.
                WaterAndFeedBreeder.TargetOffset = DiffToTransmit(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetOffset", 0, 0, Nothing))
                WaterAndFeedBreeder.LineDown1 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown1", 0, 0, Nothing))
                WaterAndFeedBreeder.LineUp1 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp1", 0, 0, Nothing))
                WaterAndFeedBreeder.LineDown2 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown2", 0, 0, Nothing))
                WaterAndFeedBreeder.LineUp2 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp2", 0, 0, Nothing))
                ' CUInt throws for a negative or non-numeric entry, which lands in the Catch
                ' below. The UInteger result is then stored in a UShort field.
                WaterAndFeedBreeder.WaterCycleOn = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOn", 0, 0, Nothing))
                WaterAndFeedBreeder.WaterCycleOff = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOff", 0, 0, Nothing))
                WaterAndFeedBreeder.FeederCycleOn = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOn", 0, 0, Nothing))
                WaterAndFeedBreeder.FeederCycleOff = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOff", 0, 0, Nothing))

                ' When AdvanceFeed is True, the auger fields keep their previous values, and
                ' CopyData still includes them.
                If Not m_objProgramSetup.AdvanceFeed Then
                    WaterAndFeedBreeder.AugerCycleOn = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOn", 0, 0, Nothing))
                    WaterAndFeedBreeder.AugerCycleOff = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOff", 0, 0, Nothing))

                End If

            End With
        Catch ex As Exception
            ' Errors are only logged, not rethrown, and AbortTransmit is set so the caller does
            ' not transmit the partly updated structure.
            AbortTransmit = True
            ' The table's command ID and the full exception text go into the log entry.
            Utilities.WriteErrorToFile("", "", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try
    End Sub

End Class
