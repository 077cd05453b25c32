' Holds a 51-record light schedule (day, start time, light relay bits and four dimmer intensities)
' and moves it between conv_buf and an editable grid. SetRowsAndColsNum builds the layout first:
' two fixed columns, then one checkbox per present light relay and one numeric column per present
' dimmer, recorded in three parallel lists that the grid methods read at index column minus 2.
' CopyData packs or unpacks the buffer, ConvertDataFromStructureToDataTable fills the grid and
' UpdateStruct writes edits back. Grid row r maps to record r+1, so record 0 is transferred but
' never shown.
Imports SolnoLio
Imports DalnoMex
Imports Ralsator

Public Class LightForFeedDays
    Inherits cPlatinumTable
#Region "Structures"
    ''' <summary>
    ''' One record in buffer order: Day and start take two bytes each, Relay one and Intens four
    ''' (VBFixedArray(3) gives indexes 0 to 3).
    ''' </summary>
    Structure Light_Struct
        Public Day As Int16
        Public start As Int16
        Public Relay As Byte
        <VBFixedArray(3)> Public Intens() As Byte

        ''' <summary>
        ''' Intens starts as Nothing, so this must run before intensities are read into a fresh
        ''' record; CopyData calls it for each record on Host_In.
        ''' </summary>
        Public Sub Initialize()
            ReDim Intens(3)
        End Sub
    End Structure
#End Region

    Protected Const ARRAY_SIZE As Short = 51
    Protected m_structListLight(ARRAY_SIZE - 1) As Light_Struct
    ''' <summary>
    ''' Receives one bit value per present light relay, e.g. 4 for the relay at offset 2.
    ''' </summary>
    Protected m_ExistLightRelay As New List(Of Byte)
    Protected Light_Dimmer(3) As Byte
    ''' <summary>
    ''' This list and the two below hold one entry per extra grid column in column order; for a
    ''' light column the mask is a bit of Relay, for a dimmer column it is an index into Intens.
    ''' </summary>
    Protected m_strListRelaysColumnsHeaders As New List(Of String)
    Protected m_intListRelayColumnsValuesMask As New List(Of Integer)
    Protected m_intListColumnRelayType As New List(Of COLUMN_TYPE)
    Protected Enum COLUMN_TYPE
        LIGHT
        DIMMER
    End Enum
    Protected RELAYS_PRESENT_MASK() As Integer = {1, 2, 4, 8}

    Sub New()
        m_intTableCommandID = 149
        _ShowColumnsHeader = True
        enable_send_to = True
        ' Matches the bytes CopyData moves per record: 2+2+1+4 field bytes plus one pad byte.
        m_intRecordSize = 10
    End Sub

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' LightForNoFeedDays sets the ID to 38; for 149 the caption is replaced only when
        ' m_boolFeedCycleInCycle is true, otherwise the base caption stays.
        If Me.m_intTableCommandID = 38 Then  'PP_Light_NoFeedDays
            m_strTableCaption = Language("PP_Light_NoFeedDays")
        ElseIf Me.m_intTableCommandID = 149 Then
            If m_boolFeedCycleInCycle Then
                m_strTableCaption = Language("PP_Light_FeedDays")
            End If
        End If
    End Sub

    Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' inc is the shared cursor into conv_buf, advanced by each ElementConverterA call, so the
        ' call order below is the record layout.
        Dim count As Integer, inc As Integer = 1, tmpByte As Byte
        Try
            For count = 0 To ARRAY_SIZE - 1
                If data_direction = DataDirection.Host_In Then
                    m_structListLight(count).Initialize()
                End If
                ElementConverterA(conv_buf, m_structListLight(count).Day, data_direction, inc)
                ElementConverterA(conv_buf, m_structListLight(count).start, data_direction, inc)
                ElementConverterA(conv_buf, m_structListLight(count).Relay, data_direction, inc)

                ' Keeps only the low four bits, one per light relay, in the struct after the byte
                ' has been converted.
                m_structListLight(count).Relay = m_structListLight(count).Relay And 15 '0x0F
                ElementConverterA(conv_buf, m_structListLight(count).Intens(0), data_direction, inc)
                ElementConverterA(conv_buf, m_structListLight(count).Intens(1), data_direction, inc)
                ElementConverterA(conv_buf, m_structListLight(count).Intens(2), data_direction, inc)
                ElementConverterA(conv_buf, m_structListLight(count).Intens(3), data_direction, inc)

                ' Pad byte that fills the record to 10 bytes; its value is not kept.
                ElementConverterA(conv_buf, tmpByte, data_direction, inc)
            Next
        Catch ex As Exception
            count = 500
            Throw
        End Try
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Time")
        For col_ind As Integer = 0 To 1
            dg_display.ColumnAlignment(col_ind) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.ColumnFormat(0) = "{0:0}"
        ' Column 1 holds the start time; for a numeric value this pattern prints e.g. 830 as
        ' 08:30.
        dg_display.ColumnFormat(1) = "{0:00:00}"
        Dim i As Integer
        Dim rel_count As Integer = 0
        ' Extra columns follow the list order from SetRowsAndColsNum: light checkboxes first, then
        ' dimmer number columns.
        For i = 2 To m_intTableTotalColumns - 1
            If m_intListColumnRelayType(rel_count) = COLUMN_TYPE.LIGHT Then
                dg_display.ColumnPresentation(i) = New DataGridViewCheckBoxCell()
            Else
                dg_display.ColumnFormat(i) = "{0:0}"
            End If
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListRelaysColumnsHeaders(rel_count)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            rel_count = rel_count + 1
        Next
        Return True
    End Function

    Overrides Sub SetRowsAndColsNum()
        ' Counts reset to the two fixed columns; the calls below add one column per present device
        ' and must run before any method that indexes the parallel lists.
        m_intTableTotalRows = 50
        m_intTableTotalColumns = 2

        SetLightDevicesPreferences()
        SetDimmerDevicesPreferences()

    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim expand As Integer

        ' Grid row 0 shows record 1.
        For row As Integer = 0 To m_intTableTotalRows - 1
            expand = 0
            dg_table.AddData(m_structListLight(row + 1).Day, row, 0)
            dg_table.AddData(FromNumToTime(m_structListLight(row + 1).start), row, 1)
            Dim rel_count As Integer = 0
            For col As Integer = 2 To m_intTableTotalColumns - 1

                If m_intListColumnRelayType(rel_count) = COLUMN_TYPE.LIGHT Then
                    ' Gives 0 when the bit is clear or the mask value when set, e.g. Relay 5 with
                    ' mask 4 gives 4.
                    dg_table.AddData(CInt(m_structListLight(row + 1).Relay) And CInt(m_intListRelayColumnsValuesMask(rel_count)), row, col)
                Else
                    dg_table.AddData(m_structListLight(row + 1).Intens(CByte(m_intListRelayColumnsValuesMask(rel_count))), row, col)
                End If
                rel_count = rel_count + 1
            Next
        Next
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Try
            For row As Integer = 0 To m_intTableTotalRows - 1
                Dim RadioButtonValueMask As Integer
                m_structListLight(row + 1).Day = CShort(dg_table.Item(row, 0))
                m_structListLight(row + 1).start = FromTimeToNum(CStr(dg_table.Item(row, 1)))
                Dim rel_count As Integer = 0
                ' Relay is rebuilt from scratch, so unchecked columns and absent relays leave zero
                ' bits.
                m_structListLight(row + 1).Relay = 0
                For col As Integer = 2 To m_intTableTotalColumns - 1
                    If m_intListColumnRelayType(rel_count) = COLUMN_TYPE.LIGHT Then
                        RadioButtonValueMask = m_intListRelayColumnsValuesMask(rel_count)
                        ' Any cell text other than "False" counts as checked.
                        If dg_table.Item(row, col) = "False" Then RadioButtonValueMask = 0
                        ' Masks are distinct bits, so adding equals OR-ing: Light1 and Light3
                        ' checked give 1 + 4 = 5.
                        m_structListLight(row + 1).Relay += CByte(RadioButtonValueMask)
                    Else
                        ' CByte raises an exception for values outside 0 to 255, which the Catch
                        ' passes on.
                        m_structListLight(row + 1).Intens(CByte(m_intListRelayColumnsValuesMask(rel_count))) = CByte(dg_table.Item(row, col))
                    End If
                    rel_count = rel_count + 1
                Next
            Next
        Catch ex As System.Exception
            Throw
        End Try
    End Sub
    Protected Overridable Sub SetLightDevicesPreferences()
        ' SearchedValue is set before each Array.Exists call, which runs FindItemInArray over
        ' _RelaysLayout; only relays found there get a column.
        For rel_count As Relays = Relays.Light1 To Relays.Light4
            SearchedValue = rel_count
            If Array.Exists(_RelaysLayout, AddressOf FindItemInArray) = True Then
                m_intTableTotalColumns += 1
                ' The enum value minus 146 must be 0 to 3 to index RELAYS_PRESENT_MASK; offset 2
                ' gives 2^2 = 4 here and mask 4 below.
                m_ExistLightRelay.Add(CByte(2 ^ CShort(CShort(rel_count) - 146)))
                m_strListRelaysColumnsHeaders.Add(Me.GetRelayLanguageString(CShort(rel_count)))
                m_intListRelayColumnsValuesMask.Add(RELAYS_PRESENT_MASK(CShort(rel_count) - 146))
                m_intListColumnRelayType.Add(COLUMN_TYPE.LIGHT)
            End If
        Next
    End Sub

    Protected Overridable Sub SetDimmerDevicesPreferences()
        For rel_count As Analog_Outputs = Analog_Outputs.LIGHT_DIMMER_1 To Analog_Outputs.LIGHT_DIMMER_4
            SearchedValue = rel_count
            If Array.Exists(m_arrayAnalogOutputs, AddressOf FindItemInArray) = True Then
                m_intTableTotalColumns += 1
                ' Enum ToString yields the member name, so the key is e.g.
                ' INTENSITY_LIGHT_DIMMER_1.
                m_strListRelaysColumnsHeaders.Add(Language("INTENSITY_" & rel_count.ToString))
                ' The enum value minus 5 is stored as the Intens index and must come out 0 to 3.
                m_intListRelayColumnsValuesMask.Add(CInt(rel_count) - 5)
                m_intListColumnRelayType.Add(COLUMN_TYPE.DIMMER)
            End If
        Next
    End Sub
End Class
