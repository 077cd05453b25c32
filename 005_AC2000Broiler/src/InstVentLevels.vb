' Keeps a table of 20 ventilation levels and moves it between a byte record buffer, an editable
' grid and the record objects. Each level holds a fan-group bitmask, on and off values, a
' difference value and one or two speeds. InitializeTable must run first: it links the
' curtain-level table found among the related objects and sets the record size and fan count from
' Table_Version, which every later method reads. CopyData fills or serializes m_objVentLevelData,
' ConvertDataFromStructureToDataTable unpacks it into grid cells, ValueValidation checks each
' edited cell against help_array, and UpdateStruct packs the cells back. Five curtain values per
' level are shown and edited in the same row but stored in the linked curtain table, which
' TransmitData sends before this one.
Imports DalnoMex
Imports SolnoLio

Public Class InstVentLevels : Inherits cAC2000Table

    ''' <summary>
    ''' Number of rows, one per ventilation level; every copy loop and the grid row count use it.
    ''' </summary>
    Private Const MAX_LEVEL As Integer = 20
    ''' <summary>
    ''' Base fan count for version 1; InitializeTable adds 4 for versions 2 and 3, giving 12. It
    ''' must run only once, because it adds to the value rather than setting it, and the fan
    ''' columns, bit masks and validation ranges all follow from this count.
    ''' </summary>
    Private m_intTotaFans As Integer = 8
    ''' <summary>
    ''' Holds one record per level, each of the class matching Table_Version. Members are read
    ''' through late binding, so the field names must stay the same in all three record classes.
    ''' </summary>
    Dim m_objVentLevelData As New List(Of Object) 'collection of Vent_Level_Version
    ''' <summary>
    ''' Curtain-level table whose five values per level fill the last grid columns; it stays Nothing
    ''' when no related object has that type name.
    ''' </summary>
    Private m_objInstCurtainLevel As InstCurtainLevel
    Private m_intArraySelectedFans As New List(Of Integer)

    ''' <summary>
    ''' Version 1 record, 14 bytes: a one-byte group mask for up to 8 fans, three Singles of 4 bytes
    ''' each and a one-byte speed.
    ''' </summary>
    Public Class Vent_Level_Version1
        Public Vent_Group As Byte
        Public Vent_On As Single
        Public Vent_Off As Single
        Public Vent_Diff As Single
        Public Vent_speed As Byte
    End Class
    ''' <summary>
    ''' Version 2 record, 15 bytes: the group mask widens to a Short so that 12 fan bits fit.
    ''' </summary>
    Public Class Vent_Level_Version2
        Public Vent_Group As Short
        Public Vent_On As Single
        Public Vent_Off As Single
        Public Vent_Diff As Single
        Public Vent_speed As Byte
    End Class
    ''' <summary>
    ''' Version 3 record, 16 bytes: the same as version 2 plus a second one-byte speed.
    ''' </summary>
    Public Class Vent_Level_Version3
        Public Vent_Group As Short
        Public Vent_On As Single
        Public Vent_Off As Single
        Public Vent_Diff As Single
        Public Vent_speed As Byte
        Public Vent_speed2 As Byte
    End Class

    ''' <summary>
    ''' Sets the command id and display name and turns on send-to, column headers and the vent
    ''' panel; InitializeTable may turn the vent panel off again.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = Tablesi.InstVentLevels
        m_strTableName = "Vent levels"
        enable_send_to = True
        _ShowColumnsHeader = True
        m_boolShowVentPanel = True
    End Sub

    ''' <summary>
    ''' Runs the base set-up, then keeps the last related object whose type is InstCurtainLevel as
    ''' the curtain table. The record sizes equal the byte counts of the three record classes, so
    ''' the field sequence in each CopyData version must keep to them. An unknown version leaves
    ''' both the record size and the fan count unchanged.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(i).GetType.Name
                Case "InstCurtainLevel"
                    m_objInstCurtainLevel = _RelatedObjects.Item(i)
            End Select
        Next

        If ((MyBase.Table_Version = 1)) Then
            m_intRecordSize = 14
        ElseIf ((MyBase.Table_Version = 2)) Then
            m_intRecordSize = 15
            ' 8 + 4 = 12 fans, matching the 12 fan bits that a Short group mask carries.
            m_intTotaFans += 4
        ElseIf ((MyBase.Table_Version = 3)) Then
            m_intRecordSize = 16
            m_intTotaFans += 4
        End If


        m_structVentPanelProperties.ShowTunnelHelper = True
        m_structVentPanelProperties.TunnelHelperString = Language(Vent_Mode.Tunnel.ToString)
        ' With no tunnel level set, the vent panel is hidden, and DisplayDataGridVer1 likewise
        ' colours no rows.
        If (MyBase.TunnelLevel = 0) Then
            m_boolShowVentPanel = False
        End If



    End Sub

    ''' <summary>
    ''' Dispatches to the per-version copy; for any other version nothing is copied.
    ''' </summary>
    Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        If (MyBase.Table_Version = 1) Then
            CopyDataVer1(data_direction)
        ElseIf (MyBase.Table_Version = 2) Then
            CopyDataVer2(data_direction)
        ElseIf (MyBase.Table_Version = 3) Then
            CopyDataVer3(data_direction)
        End If

    End Sub

    ''' <summary>
    ''' Walks all 20 levels with a single buffer_index, so the five fields must be converted in this
    ''' order to match the record layout. In the ToObject direction each level reuses the record
    ''' already in the list, so the list must already hold those records; in the other direction a
    ''' new record is filled and stored.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim buffer_index As Integer = 1 'buffer start index

        For table_index As Integer = 0 To MAX_LEVEL - 1 Step 1

            Try
                Dim oVentLevelDataVer1 As New InstVentLevels.Vent_Level_Version1
                If (data_direction = DalnoMex.DataDirection.ToObject) Then
                    oVentLevelDataVer1 = CType(m_objVentLevelData(table_index), InstVentLevels.Vent_Level_Version1)
                End If

                ' Byte group mask, then the on, off and difference Singles, then the one-byte
                ' speed: 1 + 4 + 4 + 4 + 1 = 14 bytes, the version 1 record size.
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer1.Vent_Group, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer1.Vent_On, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer1.Vent_Off, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer1.Vent_Diff, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer1.Vent_speed, data_direction, buffer_index, IsBigEndian)

                ' The first pass grows the list to 20 records; later passes replace records in
                ' place.
                If (table_index < m_objVentLevelData.Count) Then
                    m_objVentLevelData(table_index) = oVentLevelDataVer1
                Else
                    m_objVentLevelData.Add(oVentLevelDataVer1)
                End If
            Catch ex As Exception
                ' A failing level is logged and the loop goes on with the next level, so nothing
                ' is stored for the failed level.
                Debug.WriteLine(ex.ToString)
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Same steps as CopyDataVer1, but with the Short group mask: 2 + 12 + 1 = 15 bytes per level.
    ''' </summary>
    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim buffer_index As Integer = 1 'buffer start index

        For table_index As Integer = 0 To MAX_LEVEL - 1 Step 1

            Try
                Dim oVentLevelDataVer2 As New InstVentLevels.Vent_Level_Version2
                If (data_direction = DalnoMex.DataDirection.ToObject) Then
                    oVentLevelDataVer2 = CType(m_objVentLevelData(table_index), InstVentLevels.Vent_Level_Version2)
                End If

                Utilities.ElementConverter(conv_buf, oVentLevelDataVer2.Vent_Group, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer2.Vent_On, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer2.Vent_Off, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer2.Vent_Diff, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer2.Vent_speed, data_direction, buffer_index, IsBigEndian)

                If (table_index < m_objVentLevelData.Count) Then
                    m_objVentLevelData(table_index) = oVentLevelDataVer2
                Else
                    m_objVentLevelData.Add(oVentLevelDataVer2)
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Same steps as CopyDataVer2 plus the second speed byte, 16 bytes per level.
    ''' </summary>
    Private Sub CopyDataVer3(ByVal data_direction As DalnoMex.DataDirection)
        Dim buffer_index As Integer = 1 'buffer start index

        For table_index As Integer = 0 To MAX_LEVEL - 1 Step 1

            Try
                Dim oVentLevelDataVer3 As New InstVentLevels.Vent_Level_Version3
                If (data_direction = DalnoMex.DataDirection.ToObject) Then
                    oVentLevelDataVer3 = CType(m_objVentLevelData(table_index), InstVentLevels.Vent_Level_Version3)
                End If

                Utilities.ElementConverter(conv_buf, oVentLevelDataVer3.Vent_Group, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer3.Vent_On, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer3.Vent_Off, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer3.Vent_Diff, data_direction, buffer_index, IsBigEndian)
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer3.Vent_speed, data_direction, buffer_index, IsBigEndian)
                ' The second speed comes right after the first, and the grid and validation place
                ' its column right after the speed column too.
                Utilities.ElementConverter(conv_buf, oVentLevelDataVer3.Vent_speed2, data_direction, buffer_index, IsBigEndian)

                If (table_index < m_objVentLevelData.Count) Then
                    m_objVentLevelData(table_index) = oVentLevelDataVer3
                Else
                    m_objVentLevelData.Add(oVentLevelDataVer3)
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.ToString)
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Only versions from 1 up build the grid; for lower versions the function returns the default
    ''' False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If (MyBase.Table_Version >= 1) Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function

    ''' <summary>
    ''' Sets headers, cell formats and row colours, with column positions following m_intTotaFans.
    ''' For version 1 with 8 fans: 0 is the level, 1 to 8 the fans, 9 on, 10 off, 11 speed, 12
    ''' difference, 13 to 16 curtains, and 17 holds the fifth curtain value under the Tunnel header.
    ''' That makes 18 columns, as SetRowsAndColsNum sets. With 12 fans, version 2 ends at column 21,
    ''' and version 3, with speeds at 15 and 16, ends at 22.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim ColCounter As Integer
        Dim column_index As Integer = 1

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Ac2_Inst_VentLevels_ColLevel")
        'Insert column index(0)-"Level" and generate the other columns for the number of the FANS in the recoed
        For ColCounter = 1 To m_intTotaFans
            dg_display.TheDataGrid.Columns(column_index).HeaderText = Language("Ac2_Inst_VentLevels_ColFan") & " " & ColCounter.ToString
            column_index += 1
        Next

        ' Utilities.increase works as a post-increment here: it yields the current index and then
        ' advances it. So these two headers land on columns m_intTotaFans + 1 and + 2, the on and
        ' off values.
        dg_display.TheDataGrid.Columns(Utilities.increase(column_index)).HeaderText = Language("Ac2_Fooger_Col4")
        dg_display.TheDataGrid.Columns(Utilities.increase(column_index)).HeaderText = Language("Ac2_Fooger_Col5")
        ' After the two increments, column_index already points to the next column, so this text
        ' attaches to the speed column.
        dg_display.SpecialColumnsText(column_index) = "XXX"
        ' generate column index(15) - "Fan speed1"
        Select Case (MyBase.Table_Version)
            ' Versions 1 and 2 have one speed column; version 3 has two, which moves the
            ' difference and curtain columns one place right.
            Case 1, 2
                dg_display.TheDataGrid.Columns(Utilities.increase(column_index)).HeaderText = Language("Ac2_Inst_VentLevels_Col%")
                dg_display.SpecialColumnsText(column_index) = "XXX.X"
            Case Else
                'generate column index(15) - "Fan speed1"
                dg_display.TheDataGrid.Columns(Utilities.increase(column_index)).HeaderText = Language("Ac2_Inst_VentLevels_ColFan1")
                dg_display.SpecialColumnsText(column_index) = "XXX.X"
                ' generate column index(16) - "Fan speed2"
                dg_display.TheDataGrid.Columns(Utilities.increase(column_index)).HeaderText = Language("Ac2_Inst_VentLevels_ColFan2")
                dg_display.SpecialColumnsText(column_index) = "XXX.X"
        End Select

        ' generate column index(17 to 20) - the 4 Mini tunnel curtain inlet
        dg_display.TheDataGrid.Columns(Utilities.increase(column_index)).HeaderText = Language("Ac2_Inst_VentLevels_ColDiff")

        ' Writes four curtain headers numbered 1 to 4, then the Tunnel header on the fifth column.
        ' UpdateDataGridVer1 fills these five columns from curtain-table indexes 0 to 4.
        For ColCounter = 1 To 4
            dg_display.TheDataGrid.Columns(column_index).HeaderText = Language("Ac2_Inst_VentLevels_ColCurtain") & ColCounter
            column_index += 1
        Next

        'generate column index(21) - "Tunnel"
        dg_display.TheDataGrid.Columns(column_index).HeaderText = Language("Tunnel")
        column_index += 1

        ' General format for the columns 
        For dg_index_col As Integer = 0 To m_intTableTotalColumns - 1
            ' Centres every column and numbers the rows from 1 in the read-only level column.
            dg_display.ColumnAlignment(dg_index_col) = DataGridViewContentAlignment.MiddleCenter

            For dg_index_row As Integer = 0 To m_intTableTotalRows - 1
                ' Put inside first column the row index
                If dg_index_col = 0 Then
                    dg_display.Item(dg_index_row, dg_index_col) = dg_index_row + 1
                End If
            Next
        Next

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' These column indexes are fixed for 8 fans in version 1 and 12 fans in versions 2 and 3;
        ' changing the fan counts or the column order means changing them as well.
        For counter As Integer = 0 To m_intTableTotalRows - 1
            Select Case MyBase.Table_Version
                Case 1
                    dg_display.CellFormat(counter, 9) = "{0:0.0}" 'Vent on
                    dg_display.CellFormat(counter, 10) = "{0:0.0}" 'Vent off
                    dg_display.CellFormat(counter, 12) = "{0:0.0}" 'Vent Diff
                Case 2
                    dg_display.CellFormat(counter, 13) = "{0:0.0}" 'Vent on
                    dg_display.CellFormat(counter, 14) = "{0:0.0}" 'Vent off
                    dg_display.CellFormat(counter, 16) = "{0:0.0}" 'Vent Diff
                Case Else
                    dg_display.CellFormat(counter, 13) = "{0:0.0}" 'Vent on
                    dg_display.CellFormat(counter, 14) = "{0:0.0}" 'Vent off
                    dg_display.CellFormat(counter, 15) = "{0:0}" 'Vent  Speed
                    dg_display.CellFormat(counter, 16) = "{0:0}" 'Vent  Speed 2
                    dg_display.CellFormat(counter, 17) = "{0:0.0}" 'Vent DIff
            End Select

        Next

        ' Marks the rows from the tunnel level to the last. For TunnelLevel 15, rows 14 to 19,
        ' which are levels 15 to 20, are coloured.
        If (MyBase.TunnelLevel > 0) Then
            For counter As Integer = MyBase.TunnelLevel - 1 To m_intTableTotalRows - 1
                dg_display.TheDataGrid.Rows(counter).HeaderCell.Style.BackColor = Color.LightSalmon
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Column counts: 1 level + 8 fans + on, off, speed and difference + 5 curtain values = 18.
    ''' Version 2 has 4 more fans, giving 22; version 3 also adds a second speed, giving 23. Rows
    ''' are always 20.
    ''' </summary>
    Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 18
        If (MyBase.Table_Version = 2) Then
            m_intTableTotalColumns += 4 '22 columns in table
        End If
        If (MyBase.Table_Version = 3) Then
            m_intTableTotalColumns += 5 '23 columns in table
        End If
        m_intTableTotalRows = MAX_LEVEL
    End Sub

    ''' <summary>
    ''' Only versions from 1 up are copied to the grid.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        'copy data from object to the datagrid
        If (MyBase.Table_Version >= 1) Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Expands each record into a grid row: the group mask becomes a list of selected fan numbers
    ''' in the fan columns, followed by the scalar fields and the five curtain values. At the end
    ''' the base class snapshots the grid into help_array, which validation later uses to revert bad
    ''' input.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim selectedfans(m_intTotaFans - 1) As Byte    'Save to array the selection flag of each fan
        Dim m_btArrayActiveFans(m_intTotaFans - 1) As Byte    'Save to array the selected  fans
        Dim LevelIndex, hh, index, i, c As Integer
        Dim j As Integer = 1

        ' Fills only as many rows as there are records in the list.
        For LevelIndex = 0 To m_objVentLevelData.Count - 1 'copy data for all levels
            i = 1

            Debug.WriteLine("m_objVentLevelData(" & LevelIndex & ").Vent_Group = " & m_objVentLevelData.Item(LevelIndex).Vent_Group)

            'Arrange the fans groups according to the binary  pattern
            For h = 0 To selectedfans.Length - 1
                ' i takes the values 1, 2, 4 and so on, so each entry becomes 1 or 0 for the
                ' matching bit. For a mask of 10, binary 1010, fans 2 and 4 are selected.
                selectedfans(h) = (m_objVentLevelData.Item(LevelIndex).Vent_Group And i) / (i)
                i <<= 1
            Next

            'Generate array of the selected fans table columns
            j = 1
            c = 0
            Array.Clear(m_btArrayActiveFans, 0, m_btArrayActiveFans.Length)

            ' Packs the selected fan numbers to the left and leaves zeros after them; a mask of 10
            ' gives 2, 4, 0, 0 and so on.
            For index = 0 To m_btArrayActiveFans.Length - 1

                If selectedfans(index) = 1 Then   'Check if the fan num is selected
                    m_btArrayActiveFans(Utilities.increase(c)) = j  'Save the number of the selected fan nom
                End If

                j += 1  'Increase the fan selected index
            Next

            c = 0

            ' Writes the packed fan numbers into columns 1 to m_intTotaFans. On exit hh is
            ' m_intTotaFans + 1, the on column used next.
            For hh = 1 To m_btArrayActiveFans.Length 'update table based on number of fans

                dg_table(LevelIndex, hh, -1) = m_btArrayActiveFans(Utilities.increase(c))

            Next

            ' The order on, off, speed, second speed, difference, curtains must match the column
            ' headers and UpdateStructVer1.
            dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objVentLevelData.Item(LevelIndex).Vent_On
            dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objVentLevelData.Item(LevelIndex).Vent_Off
            dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objVentLevelData.Item(LevelIndex).Vent_speed
            If (MyBase.Table_Version >= 3) Then
                dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objVentLevelData.Item(LevelIndex).Vent_speed2
            End If
            ' The difference is stored in transmit units and converted for display by the base
            ' class; UpdateStructVer1 reverses this with DiffToTransmit.
            dg_table(LevelIndex, Utilities.increase(hh), -1) = MyBase.DiffToView(m_objVentLevelData.Item(LevelIndex).Vent_Diff)
            dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objInstCurtainLevel(LevelIndex, 0)
            dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objInstCurtainLevel(LevelIndex, 1)
            dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objInstCurtainLevel(LevelIndex, 2)
            dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objInstCurtainLevel(LevelIndex, 3)
            dg_table(LevelIndex, Utilities.increase(hh), -1) = m_objInstCurtainLevel(LevelIndex, 4)

        Next

        'copy data to object
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Only versions from 1 up are copied back, and AbortTransmit is not set here.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        'copy data from the datagrid to the object
        If (MyBase.Table_Version >= 1) Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds each record from its grid row, the reverse of UpdateDataGridVer1. It walks all 20
    ''' rows, so the list must hold 20 records.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim Data_Index As Short
        Dim i As Short
        Dim j As Short

        For i = 0 To m_intTableTotalRows - 1
            Data_Index = 0
            ' The mask is cleared first because each fan column adds its bit into it.
            m_objVentLevelData.Item(i).Vent_Group = 0

            For j = 1 To m_intTotaFans

                Dim fan_number = Val(dg_table(i, j, -1))

                If (fan_number = 0) Then
                    Data_Index = 0
                Else
                    ' Fan n sets bit n - 1, so columns holding 2 and 4 add 2 + 8 = 10. Validation
                    ' removes repeated fan numbers in a row, which keeps a repeated number from
                    ' adding its bit twice.
                    Data_Index = (2 ^ (Val(dg_table(i, j, -1)) - 1))
                End If
                m_objVentLevelData.Item(i).Vent_Group += Data_Index
            Next
            ' After the fan loop, j is m_intTotaFans + 1, the on column. Each increase then yields
            ' the next column, in the same order used to fill the grid.
            m_objVentLevelData.Item(i).Vent_On = dg_table(i, Utilities.increase(j), -1)
            m_objVentLevelData.Item(i).Vent_Off = dg_table(i, Utilities.increase(j), -1)
            m_objVentLevelData.Item(i).Vent_speed = dg_table(i, Utilities.increase(j), -1)
            If (MyBase.Table_Version >= 3) Then
                m_objVentLevelData.Item(i).Vent_speed2 = dg_table(i, Utilities.increase(j), -1)
            End If
            m_objVentLevelData.Item(i).Vent_Diff = MyBase.DiffToTransmit(dg_table(i, Utilities.increase(j), -1))

            ' The five curtain values go back to the curtain table, not into this table's records;
            ' TransmitData sends that table along with this one.
            m_objInstCurtainLevel(i, 0) = dg_table(i, Utilities.increase(j), -1)
            m_objInstCurtainLevel(i, 1) = dg_table(i, Utilities.increase(j), -1)
            m_objInstCurtainLevel(i, 2) = dg_table(i, Utilities.increase(j), -1)
            m_objInstCurtainLevel(i, 3) = dg_table(i, Utilities.increase(j), -1)
            m_objInstCurtainLevel(i, 4) = dg_table(i, Utilities.increase(j), -1)

        Next
    End Sub

    ''' <summary>
    ''' Versions 1 and 2 share the one-speed column layout; any other version uses the two-speed
    ''' layout.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If (MyBase.Table_Version = 1 Or MyBase.Table_Version = 2) Then
            ValueValidationVer1(row_num, col_num, dg_table)
        Else
            ValueValidationVer2(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Checks one edited cell for the one-speed layout. Non-numeric or failing input, including any
    ''' exception from the check, is replaced by the last good value in help_array. Accepted values
    ''' are stored there.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minimum_range_value As Object = 0 : Dim maximum_range_value As Object = 0
        Dim received_value As Object = dg_table(row_num, col_num, -1)
        Dim ArrayData(m_intTotaFans - 1) As Byte : Dim zwap As Byte
        Dim i, s, g As Integer

        Try
            If ((Not Utilities.CheckMinus(received_value)) Or (Not IsNumeric(received_value))) Then
                'take from help array the last know value 
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Return
            End If
        Catch ex As Exception
            'take from help array the last know value 
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Return
        End Try

        Select Case col_num
            ' A fan column accepts 0 for none, up to the fan count. After a valid entry the whole
            ' row of fan numbers is rebuilt: sorted ascending, zeros moved to the end and repeats
            ' removed. For 8 fans, 3, 0, 1, 3, 0, 0, 0, 0 becomes 1, 3, 0, 0, 0, 0, 0, 0.
            Case 1 To m_intTotaFans 'fans number
                minimum_range_value = 0
                maximum_range_value = m_intTotaFans
                If (Not Utilities.CheckMinMaxValue(received_value, minimum_range_value, maximum_range_value)) Then
                    Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), minimum_range_value, maximum_range_value)
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'take from help array the last know value 
                Else
                    help_array(row_num, col_num) = received_value
                    'Sort the table columns  checking that one fan is defined one time 

                    For i = 0 To m_intTotaFans - 1
                        ' All fan columns are read and rewritten, one Byte slot each.
                        ArrayData(i) = dg_table(row_num, i + 1, -1)
                    Next

                    ' Descending bubble sort, which pushes all zeros to the end; 3, 0, 1, 3
                    ' becomes 3, 3, 1, 0.
                    For s = 0 To m_intTotaFans - 1
                        For i = 0 To m_intTotaFans - 2
                            If (ArrayData(i) < ArrayData(i + 1)) Then
                                zwap = ArrayData(i)
                                ArrayData(i) = ArrayData(i + 1)
                                ArrayData(i + 1) = zwap
                            End If
                        Next
                    Next

                    ' Ascending sort that never swaps a zero into place, so only the nonzero front
                    ' is reordered; 3, 3, 1, 0 becomes 1, 3, 3, 0.
                    For s = 0 To m_intTotaFans - 1
                        For i = 0 To m_intTotaFans - 2
                            If (ArrayData(i) > ArrayData(i + 1) And ArrayData(i + 1) <> 0) Then
                                zwap = ArrayData(i)
                                ArrayData(i) = ArrayData(i + 1)
                                ArrayData(i + 1) = zwap
                            End If
                        Next
                    Next

                    ' Where two neighbours are equal, the rest of the row shifts one place left;
                    ' 1, 3, 3, 0 becomes 1, 3, 0, 0.
                    For s = 0 To m_intTotaFans - 2
                        If (ArrayData(s) = ArrayData(s + 1)) Then
                            For g = s To m_intTotaFans - 2
                                ArrayData(g) = ArrayData(g + 1)
                            Next
                        End If
                    Next

                    ' The shift copies the last slot into the one before it without clearing the
                    ' last slot, so an equal pair left at the end is cleared here.
                    If (ArrayData(m_intTotaFans - 2) = ArrayData(m_intTotaFans - 1)) Then
                        ArrayData(m_intTotaFans - 1) = 0
                    End If

                    ' Writes the rebuilt row back into all fan columns.
                    For i = 0 To m_intTotaFans - 1

                        If (ArrayData(i) = 0) Then
                            dg_table(row_num, i + 1, -1) = 0
                        Else
                            dg_table(row_num, i + 1, -1) = ArrayData(i)
                        End If

                    Next

                End If
                ' The fan case returns here, so the shared range check below runs only for the
                ' other columns.
                Return

            ' On and off values are limited to 0 to 25.
            Case m_intTotaFans + 1, m_intTotaFans + 2   'Vent_On , Vent_Off
                minimum_range_value = 0
                maximum_range_value = 25

            ' The speed column and the five curtain columns, m_intTotaFans + 5 to + 9, take values
            ' from 0 to 100.
            Case m_intTotaFans + 3, m_intTotaFans + 5 To m_intTotaFans + 9 'Vent_speed , CurtainInOpenLevel  , CurtainInPw2Level , CurtainInPw3Level , CurtainInPw4Level , CurtainInCloseLevel 
                minimum_range_value = 0
                maximum_range_value = 100

            ' The difference limit is 20 in transmit units, converted to display units.
            Case m_intTotaFans + 4  'Vent_Diff 
                minimum_range_value = 0
                maximum_range_value = MyBase.DiffToView(20)

        End Select
        ' check min amx
        If (Not Utilities.CheckMinMaxValue(received_value, minimum_range_value, maximum_range_value)) Then
            ' Columns that match no case keep both limits at 0, so only 0 passes for them.
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), minimum_range_value, maximum_range_value)
            'take from help array the last know value 
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            'update help array
            help_array(row_num, col_num) = received_value
        End If   'min amx
    End Sub

    ''' <summary>
    ''' Same checks as ValueValidationVer1, for the two-speed layout of version 3, in which every
    ''' column after the first speed moves one place right.
    ''' </summary>
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minimum_range_value As Object = 0 : Dim maximum_range_value As Object = 0
        Dim received_value As Object = dg_table(row_num, col_num, -1)
        Dim ArrayData(m_intTotaFans - 1) As Byte : Dim zwap As Byte
        Dim i, s, g As Integer

        Try
            If ((Not Utilities.CheckMinus(received_value)) Or (Not IsNumeric(received_value))) Then
                'take from help array the last know value 
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Return
            End If
        Catch ex As Exception
            'take from help array the last know value 
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Return
        End Try

        Select Case col_num
            Case 1 To m_intTotaFans 'fans number
                minimum_range_value = 0
                maximum_range_value = m_intTotaFans
                If (Not Utilities.CheckMinMaxValue(received_value, minimum_range_value, maximum_range_value)) Then
                    Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), minimum_range_value, maximum_range_value)
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'take from help array the last know value 
                Else
                    help_array(row_num, col_num) = received_value
                    'Sort the table columns  checking that one fan is defined one time 

                    For i = 0 To m_intTotaFans - 1
                        ArrayData(i) = dg_table(row_num, i + 1, -1)
                    Next

                    For s = 0 To m_intTotaFans - 1
                        For i = 0 To m_intTotaFans - 2
                            If (ArrayData(i) < ArrayData(i + 1)) Then
                                zwap = ArrayData(i)
                                ArrayData(i) = ArrayData(i + 1)
                                ArrayData(i + 1) = zwap
                            End If
                        Next
                    Next

                    For s = 0 To m_intTotaFans - 1
                        For i = 0 To m_intTotaFans - 2
                            If (ArrayData(i) > ArrayData(i + 1) And ArrayData(i + 1) <> 0) Then
                                zwap = ArrayData(i)
                                ArrayData(i) = ArrayData(i + 1)
                                ArrayData(i + 1) = zwap
                            End If
                        Next
                    Next

                    For s = 0 To m_intTotaFans - 2
                        If (ArrayData(s) = ArrayData(s + 1)) Then
                            For g = s To m_intTotaFans - 2
                                ArrayData(g) = ArrayData(g + 1)
                            Next
                        End If
                    Next

                    If (ArrayData(m_intTotaFans - 2) = ArrayData(m_intTotaFans - 1)) Then
                        ArrayData(m_intTotaFans - 1) = 0
                    End If

                    For i = 0 To m_intTotaFans - 1

                        If (ArrayData(i) = 0) Then
                            dg_table(row_num, i + 1, -1) = 0
                        Else
                            dg_table(row_num, i + 1, -1) = ArrayData(i)
                        End If

                    Next

                End If
                Return

            Case m_intTotaFans + 1, m_intTotaFans + 2   'Vent_On , Vent_Off
                minimum_range_value = 0
                maximum_range_value = 25

            ' Both speeds and the curtain columns, m_intTotaFans + 6 to + 10, take values from 0
            ' to 100; the difference moves to m_intTotaFans + 5.
            Case m_intTotaFans + 3, m_intTotaFans + 4, m_intTotaFans + 6 To m_intTotaFans + 10 'Vent_speed , Vent_speed2 , CurtainInOpenLevel  , CurtainInPw2Level , CurtainInPw3Level , CurtainInPw4Level - CurtainInCloseLevel 
                minimum_range_value = 0
                maximum_range_value = 100

            Case m_intTotaFans + 5  'Vent_Diff 
                minimum_range_value = 0
                maximum_range_value = MyBase.DiffToView(20)

        End Select
        ' check min amx
        If (Not Utilities.CheckMinMaxValue(received_value, minimum_range_value, maximum_range_value)) Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), minimum_range_value, maximum_range_value)
            'take from help array the last know value 
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            'update help array
            help_array(row_num, col_num) = received_value
        End If   'min amx
    End Sub

    ''' <summary>
    ''' Stores the controller id, sends the curtain table first when there is one, and then sends
    ''' this table. Only the result of this table's send is returned.
    ''' </summary>
    Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        m_intControllerID = Primery


        If (m_objInstCurtainLevel IsNot Nothing) Then
            ' Runs the curtain table's own copy step before its send, so the values written back
            ' by UpdateStructVer1 take part in it.
            m_objInstCurtainLevel.CopyData(DataDirection.ToObject) 'copy the data to the object

            m_objInstCurtainLevel.TransmitData(Primery, offset)

        End If


        Return MyBase.TransmitData(Primery, offset)
    End Function

    ''' <summary>
    ''' Returns an empty record of the class matching Table_Version: versions 1 and 2 map to their
    ''' own classes and any other version to the version 3 class.
    ''' </summary>
    Private Function GetVentLevelDatabject() As Object
        If (MyBase.Table_Version = 1) Then
            Return New Vent_Level_Version1
        ElseIf (MyBase.Table_Version = 2) Then
            Return New Vent_Level_Version2
        Else
            Return New Vent_Level_Version3
        End If
    End Function

End Class
