' Holds a 51-record water and feed schedule (day, time and bit bytes for water, feed and auger
' relays) and moves it between conv_buf and an editable grid. SetRowsAndColsNum adds one checkbox
' column per relay found in _RelaysLayout, recording header, bit mask and target byte in three
' parallel lists that the other grid methods read at index column minus 2. CopyData packs or
' unpacks the buffer, ConvertDataFromStructureToDataTable fills the grid, and UpdateStruct
' rebuilds the three bytes from the checkboxes. Grid row r maps to record r+1, so record 0 is
' transferred but not shown.
Imports SolnoLio
Imports DalnoMex

Public Class WaterAndFeed
    Inherits cPlatinumTable

#Region "Structures"
    ''' <summary>
    ''' One record in buffer order; each byte holds one bit per relay of its kind, counted from bit
    ''' 0 within that kind.
    ''' </summary>
    Structure WateAndFeed_Struct
        Public Day As Int16
        Public Time As Int16
        Public Water As Byte
        Public Feed As Byte
        Public Auger As Byte
    End Structure
#End Region

    Protected Enum COLUMN_RELAY_TYPE
        WATER
        FEED
        AUGER
    End Enum

    Protected Const ARRAY_SIZE As Short = 51
    Protected m_structWaterFeed(ARRAY_SIZE - 1) As WateAndFeed_Struct
    Protected m_strListRelaysColumnsHeaders As New List(Of String)
    Protected m_intListRelayColumnsValuesMask As New List(Of Integer)
    ''' <summary>
    ''' Selects which of Water, Feed or Auger a column's mask applies to.
    ''' </summary>
    Protected m_intListColumnRelayType As New List(Of COLUMN_RELAY_TYPE)
    Protected RELAYS_PRESENT_MASK() As Integer = {1, 2, 4, 8}

    Sub New()
        m_intTableCommandID = 39
        _ShowColumnsHeader = True
        enable_send_to = True
        ' The +1 covers the pad byte CopyData reads after each record; CopyData moves 7 field
        ' bytes and that pad byte per record.
        m_intRecordSize = Len(m_structWaterFeed(0)) + 1
    End Sub


    Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim count As Integer, inc As Integer = 1, tmpByte As Byte
        ' inc advances through conv_buf with each call, so the call order below is the record
        ' layout.
        For count = 0 To ARRAY_SIZE - 1
            ElementConverterA(conv_buf, m_structWaterFeed(count).Day, data_direction, inc)
            ElementConverterA(conv_buf, m_structWaterFeed(count).Time, data_direction, inc)
            ElementConverterA(conv_buf, m_structWaterFeed(count).Water, data_direction, inc)
            ElementConverterA(conv_buf, m_structWaterFeed(count).Feed, data_direction, inc)
            ElementConverterA(conv_buf, m_structWaterFeed(count).Auger, data_direction, inc)
            ' Pad byte closing each record; its value is discarded.
            ElementConverterA(conv_buf, tmpByte, data_direction, inc)
        Next
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Time")
        For col_ind As Integer = 0 To 1
            dg_display.ColumnAlignment(col_ind) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:00:00}"
        Dim i As Integer
        ' Every extra column is a checkbox, in the order SetRowsAndColsNum added them.
        For i = 2 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListRelaysColumnsHeaders(i - 2)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnPresentation(i) = New DataGridViewCheckBoxCell
        Next
        Return True
    End Function

    Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 50
        ' Start from the two fixed columns; the loops below add columns water first, then feed,
        ' then auger, and that order is the column order every other method relies on.
        m_intTableTotalColumns = 2

        For rel_count As Relays = Relays.Water1 To Relays.Water4
            ' SearchedValue is set before each Array.Exists call, which runs FindItemInArray over
            ' _RelaysLayout; only relays found there get a column.
            SearchedValue = rel_count
            If Array.Exists(_RelaysLayout, AddressOf FindItemInArray) = True Then
                m_intTableTotalColumns += 1
                m_strListRelaysColumnsHeaders.Add(Me.GetRelayLanguageString(CShort(rel_count)))
                ' Subtracting the group's first member restarts bits at 1 for each group: Water2
                ' gets 2 in the Water byte, Feed1 gets 1 in the Feed byte.
                m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(CShort(rel_count) - CShort(Relays.Water1)))
                m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.WATER)
            End If
        Next
        For rel_count As Relays = Relays.Feed1 To Relays.Feed2
            SearchedValue = rel_count
            If Array.Exists(_RelaysLayout, AddressOf FindItemInArray) = True Then
                m_intTableTotalColumns += 1
                m_strListRelaysColumnsHeaders.Add(Me.GetRelayLanguageString(CShort(rel_count)))
                m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(CShort(rel_count) - CShort(Relays.Feed1)))
                m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.FEED)
            End If
        Next
        For rel_count As Relays = Relays.Auger1 To Relays.Auger2
            SearchedValue = rel_count
            If Array.Exists(_RelaysLayout, AddressOf FindItemInArray) = True Then
                m_intTableTotalColumns += 1
                m_strListRelaysColumnsHeaders.Add(Me.GetRelayLanguageString(CShort(rel_count)))
                m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(CShort(rel_count) - CShort(Relays.Auger1)))
                m_intListColumnRelayType.Add(COLUMN_RELAY_TYPE.AUGER)
            End If
        Next
    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Try
            Dim expand As Integer
            ' Grid row 0 shows record 1.
            For row As Integer = 0 To m_intTableTotalRows - 1
                expand = 0
                dg_table.AddData(m_structWaterFeed(row + 1).Day, row, 0)
                dg_table.AddData(FromNumToTime(m_structWaterFeed(row + 1).Time), row, 1)
                Dim rel_count As Integer = 0
                For col As Integer = 2 To m_intTableTotalColumns - 1
                    Select Case m_intListColumnRelayType(rel_count)
                        Case COLUMN_RELAY_TYPE.WATER
                            ' Each cell gets 0 or the mask value, taken from the byte its column
                            ' type selects, e.g. Water 5 with mask 4 gives 4.
                            dg_table.AddData(CInt(m_structWaterFeed(row + 1).Water) And CInt(m_intListRelayColumnsValuesMask(rel_count)), row, col)
                        Case COLUMN_RELAY_TYPE.FEED
                            dg_table.AddData(CInt(m_structWaterFeed(row + 1).Feed) And CInt(m_intListRelayColumnsValuesMask(rel_count)), row, col)
                        Case COLUMN_RELAY_TYPE.AUGER
                            dg_table.AddData(CInt(m_structWaterFeed(row + 1).Auger) And CInt(m_intListRelayColumnsValuesMask(rel_count)), row, col)
                    End Select
                    rel_count = rel_count + 1
                Next
            Next
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As System.Exception
            Throw
        End Try
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            Dim RadioButtonValueMask As Integer
            For row As Integer = 0 To m_intTableTotalRows - 1
                m_structWaterFeed(row + 1).Day = CShort(dg_table.Item(row, 0))
                m_structWaterFeed(row + 1).Time = FromTimeToNum(CStr(dg_table.Item(row, 1)))
                Dim rel_count As Integer = 0
                ' All three bytes are cleared and rebuilt from the checkboxes, so only checked,
                ' present relays end up set.
                m_structWaterFeed(row + 1).Water = 0
                m_structWaterFeed(row + 1).Feed = 0
                m_structWaterFeed(row + 1).Auger = 0
                For col As Integer = 2 To m_intTableTotalColumns - 1
                    RadioButtonValueMask = m_intListRelayColumnsValuesMask(rel_count)
                    ' Any cell text other than "False" counts as checked.
                    If dg_table.Item(row, col) = "False" Then RadioButtonValueMask = 0
                    Select Case m_intListColumnRelayType(rel_count)
                        Case COLUMN_RELAY_TYPE.WATER
                            ' Distinct bits add like OR: Water1 and Water3 checked give Water = 1
                            ' + 4 = 5.
                            m_structWaterFeed(row + 1).Water += CByte(RadioButtonValueMask)
                        Case COLUMN_RELAY_TYPE.FEED
                            m_structWaterFeed(row + 1).Feed += CByte(RadioButtonValueMask)
                        Case COLUMN_RELAY_TYPE.AUGER
                            m_structWaterFeed(row + 1).Auger += CByte(RadioButtonValueMask)
                    End Select
                    rel_count = rel_count + 1
                Next
            Next
        Catch ex As System.Exception
            Throw
        End Try
    End Sub
End Class
