' Shows each silo's feed inventory in a two-column grid, plus an extra combo row for the active
' silo unless a silo is already selected. InitializeTable has to run first: it finds the
' FeedQuantityUpdate companion among the related objects, sizes it to the silo count and builds
' the active-silo labels. Grid edits pass through ValueValidation, which restores rejected cells
' from help_array. They then reach UpdateStruct, which fills both the inventory array and the
' companion's quantities. CopyData and TransmitData handle this table first and the companion
' second, and transmit stops if this table fails.
Imports Ralsator.cConstants
Imports DalnoMex.Utilities
Imports System.Windows.Forms

''' <summary>
''' Represent SYS_FEED_INVENTORY_TABLE from table 8
''' </summary>
Public Class Sys_FeedInventory
    Inherits ActiveSilo

    ''' <summary>
    ''' Represent the active feeder.
    ''' </summary>
    Private m_strListActiveFeeder As New List(Of String)
    Private m_objFeedQuantityUpdate As FeedQuantityUpdate

    Public Sub New()

        _ShowColumnsHeader = False

    End Sub


    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        Dim sName As String

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The match uses the exact runtime type name, so a subclass is not picked up. With several
        ' matches, the last one wins.
        For i = 0 To _RelatedObjects.Count - 1
            sName = _RelatedObjects(i).GetType().Name
            Select Case sName
                Case "FeedQuantityUpdate"
                    m_objFeedQuantityUpdate = _RelatedObjects(i)
            End Select
        Next i

        ' If no FeedQuantityUpdate was supplied, the field is still Nothing here and this line
        ' throws NullReferenceException.
        m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos


        ' Entry 0 means both or all silos and entry n means silo n, because
        ' ConvertDataFromStructureToDataTable indexes this list by the active-silo enum value.
        ' Below version 66, only the label prefix key differs. Entries are appended and never
        ' cleared, so running this again adds them a second time.
        If Table_Version >= 66 Then
            m_strListActiveFeeder.AddRange({CStr(Me.Language("PP_Both")), Me.Language("PP_SiloString") & "1", Me.Language("PP_SiloString") & "2"})
            ' With 4 silos the list grows to five entries and entry 0 becomes the all label. Any
            ' other count keeps three entries.
            If m_intNumberOfSilos = 4 Then
                m_strListActiveFeeder(0) = CStr(Me.Language("PP_ALL"))
                m_strListActiveFeeder.AddRange({Me.Language("PP_SiloString") & "3", Me.Language("PP_SiloString") & "4"})
            End If
        Else
            m_strListActiveFeeder.AddRange({CStr(Me.Language("PP_Both")), Me.Language("PP_ActiveFeedBin") & "1", Me.Language("PP_ActiveFeedBin") & "2"})
            If m_intNumberOfSilos = 4 Then
                m_strListActiveFeeder(0) = CStr(Me.Language("PP_ALL"))
                m_strListActiveFeeder.AddRange({Me.Language("PP_ActiveFeedBin") & "3", Me.Language("PP_ActiveFeedBin") & "4"})
            End If
        End If
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        MyBase.CopyData(data_direction)
        ' FeedQuantityUpdate packs the quantities on a send and returns at once on a read.
        m_objFeedQuantityUpdate.CopyData(data_direction)

    End Sub

    Public Overrides Function TransmitData(Primery As Byte, offset As UShort) As Boolean

        If Not MyBase.TransmitData(Primery, offset) Then Return False

        Return m_objFeedQuantityUpdate.TransmitData(Primery, offset)

    End Function

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' The combo sits in row m_intNumberOfSilos, the extra row that SetRowsAndColsNum adds. The
        ' loop formats rows 0 to count−1, which with 4 silos means rows 0–4, the same five rows
        ' the table has.
        If Not m_boolSiloSelected Then
            dg_display.CellPresentation(m_intNumberOfSilos, 1) = New DataGridViewComboBoxCell
            For i = 0 To m_strListActiveFeeder.Count - 1
                dg_display.CellFormat(i, 1) = "{0:0}"
                dg_display.ComboCellList(m_intNumberOfSilos, 1) = m_strListActiveFeeder(i)
            Next
        End If
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2

        ' With 4 silos this gives 5 rows, or 4 rows when a silo is already selected and the
        ' active-silo row is dropped.
        m_intTableTotalRows = m_intNumberOfSilos + 1
        If m_boolSiloSelected Then m_intTableTotalRows = m_intNumberOfSilos

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        For i = 0 To m_intNumberOfSilos - 1
            ' The # is replaced by the one-based silo number, so row 0 reads silo 1.
            dg_table(i, 0) = Me.Language("Sys_FeedInv_Struct.Total_Feed_In_Silo").ToString.Replace("#", i + 1)
            dg_table(i, 1) = Me.m_snlArrayFeedInventory(i)
        Next
        ' After the loop, i equals m_intNumberOfSilos, so the active-silo row is the one just past
        ' the silo rows. UpdateStruct relies on the same position.
        If Not Me.m_boolSiloSelected Then
            dg_table(i, 0) = Me.Language("Sys_FeedInv_Struct.Active_Silo")
            ' An enum value at or beyond the list count throws ArgumentOutOfRangeException.
            dg_table(i, 1) = Me.m_strListActiveFeeder(m_enumActiveSilo)
        End If

        ' ValueValidation restores rejected cells from this help_array snapshot.
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        Dim s As Single

        For i = 0 To m_intNumberOfSilos - 1
            ' The companion gets the value after WeightToTransmit, while the inventory array keeps
            ' the displayed value unchanged.
            s = WeightToTransmit(dg_display(i, 1))
            Me.m_objFeedQuantityUpdate(i) = s
            Me.m_snlArrayFeedInventory(i) = dg_display(i, 1)
        Next
        If Not Me.m_boolSiloSelected Then
            Me.ActiveFeedBin = dg_display(i, 1)
        End If

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim val As Object = dg_table(row_num, col_num)
        Dim min_val As Object = 0
        Dim max_val As Object = 0

        ' An emptied cell is put back to its last accepted value.
        If val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0 To m_intNumberOfSilos - 1
                ' Or does not short-circuit, so both checks run on every value.
                If Not CheckMinus(val) Or Not IsNumeric(val) Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If
                min_val = 0
                ' Only Kilo gets the 99999 ceiling. Every other unit gets 220258, and the floor is
                ' 0 either way.
                If Me.weight_unit = DalnoMex.WeightUnits.Kilo Then
                    max_val = 99999
                Else
                    max_val = 220258
                End If
            ' Rows past the silos, such as the active-silo combo row, get no range check.
            Case Else
                Exit Sub
        End Select
        If Not CheckMinMaxValue(val, min_val, max_val) Then
            ShowMinMaxMsg(Me.Language("PP_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Storing an accepted value makes it the one restored on the next rejection.
            help_array(row_num, col_num) = val
        End If

    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As System.Collections.Generic.List(Of Object))
        Dim i As Integer

        ' Only the N silo inventories are added. The active silo is not included.
        For i = 0 To m_intNumberOfSilos - 1
            VariablesList.Add(m_snlArrayFeedInventory(i))
        Next

    End Sub

End Class

Public Class Test

End Class
