' Provides the feed-inventory table and the single-byte alarm setting table. Sys_FeedInventory
' shows one inventory row per silo, plus an active-silo combo row when no silo is selected. It
' locates a FeedQuantityUpdate among its related objects in InitializeTable and sizes it to the
' silo count. UpdateStruct fills that FeedQuantityUpdate with converted weights, and CopyData and
' TransmitData then handle it after the active-silo byte inherited from ActiveSilo.
' InitializeTable must therefore run before those calls. Sys_Alarm_Setting is a one-row yes/no
' table that works only for version 2.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class FeedQuantityUpdate
    Inherits cEmptyTable

    ''' <summary>
    ''' One quantity per silo; it has two elements until SetNumberOfSilos resizes it.
    ''' </summary>
    Private m_intArrayFeedQuantityUpdate() As Single

    Public Sub New()
        MyBase.m_intTableCommandID = 128
        ReDim m_intArrayFeedQuantityUpdate(1)
    End Sub

    Default Public Property Quantity(ByVal index As Integer) As Single
        Get
            Return m_intArrayFeedQuantityUpdate(index)
        End Get
        Set(ByVal value As Single)
            m_intArrayFeedQuantityUpdate(index) = value
        End Set
    End Property

    Public WriteOnly Property SetNumberOfSilos As Integer
        Set(value As Integer)
            ' ReDim without Preserve clears all quantities; a value of 4 gives indices 0 to 3.
            ReDim m_intArrayFeedQuantityUpdate(value - 1)
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Nothing is read back for ToStruct; only the other direction writes the quantities into
        ' conv_buf, one per silo in index order.
        If (data_direction = DataDirection.ToStruct) Then
        Else
            Dim converters_count As Integer = 1
            For i As Integer = 0 To m_intArrayFeedQuantityUpdate.Length - 1
                ElementConverterA(conv_buf, m_intArrayFeedQuantityUpdate(i), data_direction, converters_count)
            Next
        End If
    End Sub
End Class


Public Class ActiveSilo
    Inherits cPlatinumTable

    Protected m_enumActiveSilo As ActiveFeedBin

    Public Sub New()
        m_intTableCommandID = 112
    End Sub

    Public Property ActiveFeedBin As ActiveFeedBin
        Get
            Return m_enumActiveSilo
        End Get
        Set(ByVal value As ActiveFeedBin)
            m_enumActiveSilo = value
        End Set
    End Property

    Public Overrides Sub CopyData(data_direction As DataDirection)
        ' The selection goes through a Byte local so it occupies one byte. The local is assigned
        ' back afterwards, so a value the converter writes into it becomes the new selection.
        Dim active_feed_bin As Byte = m_enumActiveSilo
        ElementConverter(conv_buf, active_feed_bin, data_direction, 1)
        m_enumActiveSilo = active_feed_bin
    End Sub

End Class

Public Class Sys_FeedInventory
    Inherits ActiveSilo

    Private m_strListActiveFeeder As New List(Of String)
    Private m_objFeedQuantityUpdate As FeedQuantityUpdate

    Public Sub New()
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Related objects are matched by runtime type name. Without a FeedQuantityUpdate among
        ' them the field stays Nothing, and the next statement throws.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "FeedQuantityUpdate"
                    m_objFeedQuantityUpdate = _RelatedObjects(i)
                Case Else
                    Continue For
            End Select
        Next

        m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos
        ' List position equals the ActiveFeedBin value: 0 is both or all, and n is silo n.
        ' Versions below 66 label entries with PP_ActiveFeedBin, later ones with PP_SiloString.
        ' With four silos, entry 0 becomes PP_ALL and the list grows to five.
        If Table_Version < 66 Then
            m_strListActiveFeeder.AddRange({Language("PP_Both"), Language("PP_ActiveFeedBin") & "1", Language("PP_ActiveFeedBin") & "2"})
            If (m_intNumberOfSilos = 4) Then
                m_strListActiveFeeder(0) = Language("PP_ALL")
                m_strListActiveFeeder.AddRange({Language("PP_ActiveFeedBin") & "3", Language("PP_ActiveFeedBin") & "4"})
            End If
        Else
            m_strListActiveFeeder.AddRange({Language("PP_Both"), Language("PP_SiloString") & "1", Language("PP_SiloString") & "2"})
            If (m_intNumberOfSilos = 4) Then
                m_strListActiveFeeder(0) = Language("PP_ALL")
                m_strListActiveFeeder.AddRange({Language("PP_SiloString") & "3", Language("PP_SiloString") & "4"})
            End If
        End If
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        MyBase.CopyData(data_direction)
        ' Always FromStruct, whatever the direction passed, so the quantities are written out even
        ' when this table loads.
        m_objFeedQuantityUpdate.CopyData(DataDirection.FromStruct)
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        If MyBase.TransmitData(Primery, offset) = False Then
            Return False
        End If

        ' The feed quantities are transmitted with the same Primery and offset, and only if this
        ' table's own transmission succeeded.
        Return CType(m_objFeedQuantityUpdate, cTable).TransmitData(Primery, offset)
    End Function

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' The combo sits at row m_intNumberOfSilos, the extra row that SetRowsAndColsNum adds only
        ' when no silo is selected.
        If (m_boolSiloSelected = False) Then
            dg_display.CellPresentation(m_intNumberOfSilos, 1) = New DataGridViewComboBoxCell

            ' Each pass adds one list entry to the combo.
            For row_num As Integer = 0 To m_strListActiveFeeder.Count - 1
                dg_display.CellFormat(row_num, 1) = "{0:0}"
                dg_display.ComboCellList(m_intNumberOfSilos, 1) = m_strListActiveFeeder(row_num)
            Next
        End If

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        ' For example, four silos give five rows, or four rows when a silo is selected.
        m_intTableTotalRows = m_intNumberOfSilos + 1

        If m_boolSiloSelected = True Then
            m_intTableTotalRows = m_intNumberOfSilos
        End If

    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim row_num As Integer
        ' After this loop row_num equals m_intNumberOfSilos, so the active-silo row lands just
        ' below the silo rows. Each label replaces "#" with the one-based silo number.
        For row_num = 0 To m_intNumberOfSilos - 1
            dg_table(row_num, 0) = (Language("Sys_FeedInv_Struct.Total_Feed_In_Silo")).ToString.Replace("#", (row_num + 1))
            dg_table(row_num, 1) = m_snlArrayFeedInventory(row_num)
        Next

        If m_boolSiloSelected = False Then
            dg_table(row_num, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
            ' The enum value indexes m_strListActiveFeeder directly, which relies on the position
            ' order built in InitializeTable.
            dg_table(row_num, 1) = m_strListActiveFeeder(m_enumActiveSilo)
        End If

        UpdateHelpArray(dg_table)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim row_num As Integer
        For row_num = 0 To m_intNumberOfSilos - 1
            ' The transmitted quantity passes through WeightToTransmit, while the inventory array
            ' keeps the value as displayed.
            Dim transmit_feed_inventory As Single = WeightToTransmit(dg_display(row_num, 1))
            m_objFeedQuantityUpdate.Quantity(row_num) = transmit_feed_inventory

            m_snlArrayFeedInventory(row_num) = dg_display(row_num, 1)
        Next

        If m_boolSiloSelected = False Then
            ' row_num again equals the silo count here; the selection is read from the display
            ' grid's combo row.
            m_enumActiveSilo = dg_display(row_num, 1)
        End If
    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim objData As Object = dg_table(row_num, col_num)

        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            ' The range is evaluated at run time from the silo count. The active-silo row falls to
            ' Case Else and is neither checked nor recorded in help_array.
            Case 0 To m_intNumberOfSilos - 1

                If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                End If

                min = 0
                ' The upper bound depends on the weight unit: 99999 for metric, 220258 otherwise.
                If weight_unit = WeightUnits.Metric Then
                    max = 99999
                Else
                    max = 220258
                End If

            Case Else
                Exit Sub
        End Select

        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        Else
            help_array(row_num, col_num) = objData
        End If

    End Sub


    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        For i As Integer = 0 To m_intNumberOfSilos - 1
            ' Adds one inventory value per silo, in silo order.
            VariablesList.Add(m_snlArrayFeedInventory(i))
        Next
    End Sub

End Class

''' <summary>
''' Keeps a single byte, AlarmMode, shown as a yes/no combo; only table version 2 is handled.
''' </summary>
Public Class Sys_Alarm_Setting
    Inherits cPlatinumTable

    Public Property AlarmMode As Byte

    Public Sub New()
        m_intTableCommandID = 114
        _ShowColumnsHeader = False
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 2
                CopyDataVer2(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim p_AlarmMode As Byte = AlarmMode
        ElementConverter(conv_buf, p_AlarmMode, data_direction, 1)
        AlarmMode = p_AlarmMode
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 2
                Return DisplayDataGridVer2(dg_display)
            Case Else

        End Select
    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        ' Entries keyed PP_Yes_No0 and PP_Yes_No1 match the text UpdateDataGridVer2 builds from
        ' AlarmMode.
        dg_display.ComboCellList(0, 1) = Language("PP_Yes_No0")
        dg_display.ComboCellList(0, 1) = Language("PP_Yes_No1")

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 2
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 1
        End Select
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 2
                UpdateDataGridVer2(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("PP_Set_Points80")
        ' Trim turns the byte into text, so AlarmMode 1 selects the key PP_Yes_No1.
        dg_table(0, 1) = Language("PP_Yes_No" & Trim(AlarmMode))

        UpdateHelpArray(dg_table)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 2
                UpdateStructVer2(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Read from dg_display, not dg_table, as with Sys_FeedInventory's combo row.
        AlarmMode = dg_display(0, 1)
    End Sub

End Class
