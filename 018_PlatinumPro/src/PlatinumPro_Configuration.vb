' Defines the configuration tables for the alarm mode, the active feed bin and the per-silo feed
' inventory. Each table moves its values between conv_buf and its own fields in CopyData, lays out
' its grid in SetRowsAndColsNum and PrepareGridForDisplay, fills the grid from its fields in
' ConvertDataFromStructureToDataTable and reads edits back in UpdateStruct. Sys_FeedInventory
' builds on ActiveSilo and works with a FeedQuantityUpdate that it finds among its related
' objects. It fills that object's quantities from grid edits and transmits it after its own data,
' so a single save sends both.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' One-row, two-column table sent with command &amp;H72; column 0 holds a fixed label and column 1
''' holds a Yes/No choice stored in AlarmMode.
''' </summary>
Public Class Sys_Alarm_Setting
    Inherits cPlatinumProTable
    ''' <summary>
    ''' 0 - Disable
    ''' other - Enable
    ''' </summary>
    Public Property AlarmMode As Byte

    Public Sub New()
        MyBase.m_intTableCommandID = &H72
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        CopyDataVer(data_direction)
    End Sub

    Private Sub CopyDataVer(data_direction As DataDirection)
        ' AlarmMode is the only value and sits at buffer position 1.
        Utilities.ElementConverter(conv_buf, AlarmMode, data_direction, 1)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return DisplayDataGridVer(dg_display)
    End Function

    Private Function DisplayDataGridVer(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        ' The entries are given in the order of their key suffix, 0 and then 1, matching the key
        ' that UpdateDataGridVer builds from AlarmMode.
        dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No0")
        dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No1")
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        UpdateDataGridVer(dg_table)
    End Sub

    Private Sub UpdateDataGridVer(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language.Item("PP_Set_Points80")
        ' The language key is built from the numeric value, so an AlarmMode of 1 gives
        ' "PP_Yes_No1".
        dg_table(0, 1) = Language.Item("PP_Yes_No" & Trim(AlarmMode))
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer(dg_table, dg_display)
    End Sub

    Private Sub UpdateStructVer(dg_table As datagridTable, dg_display As datagridDisplay)
        ' The display cell value is converted implicitly to Byte when it is assigned.
        AlarmMode = dg_display.Item(0, 1)
    End Sub

End Class

''' <summary>
''' Holds one Single quantity per silo and is sent with command &amp;H80; Sys_FeedInventory sizes it
''' and fills it.
''' </summary>
Public Class FeedQuantityUpdate
    Inherits cEmptyTable
    Private m_intArrayFeedQuantityUpdate() As Single
    Sub New()
        MyBase.m_intTableCommandID = &H80
        ' The array starts with two elements until SetNumberOfSilos resizes it.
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
            ' ReDim without Preserve discards every earlier quantity, so set this before filling
            ' values; a value of 3 gives indexes 0 to 2.
            ReDim m_intArrayFeedQuantityUpdate(value - 1)
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Quantities are only written outward; StringToTable does nothing, so incoming data never
        ' overwrites them.
        If data_direction <> DataDirection.StringToTable Then
            ' Packing starts at buffer position 1 and goes in silo order.
            Dim conv_idx As Integer = 1
            For loop_idx As Integer = 0 To m_intArrayFeedQuantityUpdate.Length - 1
                Utilities.ElementConverterA(Me.conv_buf, m_intArrayFeedQuantityUpdate(loop_idx), data_direction, conv_idx)
            Next
        End If
    End Sub
End Class

''' <summary>
''' Holds the active feed bin and is sent with command &amp;H70 as a single value at buffer position
''' 1.
''' </summary>
Public Class ActiveSilo
    Inherits cPlatinumProTable

    Protected m_enumActiveSilo As ActiveFeedBin

    Sub New()
        MyBase.m_intTableCommandID = &H70
        enable_send_to = True
    End Sub


    Public Property ActiveFeedBin As ActiveFeedBin
        Get
            Return m_enumActiveSilo
        End Get

        Set(ByVal value As ActiveFeedBin)
            m_enumActiveSilo = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Utilities.ElementConverter(Me.conv_buf, m_enumActiveSilo, data_direction, 1)
    End Sub
End Class

''' <summary>
''' Shows one feed inventory row per silo, plus an active-silo row when no Silo device is connected
''' for reading. The same connection test is repeated in four methods, and all of them must agree so
''' that the rows line up.
''' </summary>
Public Class Sys_FeedInventory
    Inherits ActiveSilo

    ''' <summary>
    ''' Index 0 means both or all bins and index k means bin k, so m_enumActiveSilo is used directly
    ''' as an index into this list.
    ''' </summary>
    Private m_strListActiveFeeder As List(Of String) = New List(Of String) 'Dual-Both 0-3
    Private m_objFeedQuantityUpdate As FeedQuantityUpdate
    Public Sub New()
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' The FeedQuantityUpdate is found by type name, and the code below requires one to be
        ' present among the related objects.
        For loop_index As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects.Item(loop_index).GetType.Name

                Case "FeedQuantityUpdate"
                    m_objFeedQuantityUpdate = CType(_RelatedObjects.Item(loop_index), FeedQuantityUpdate)
            End Select
        Next

        m_objFeedQuantityUpdate.SetNumberOfSilos = Me.m_intNumberOfSilos
        m_strListActiveFeeder.AddRange(New String() {CStr(Language.Item("PP_Both")), Language.Item("PP_ActiveFeedBin") & "1", Language.Item("PP_ActiveFeedBin") & "2"})
        ' With 4 silos the list becomes All, bin 1, bin 2, bin 3, bin 4, which is one entry more
        ' than the number of silos.
        If Me.m_intNumberOfSilos > 2 Then
            m_strListActiveFeeder(0) = Language.Item("PP_ALL")
            For loop_active_feeder As Integer = 2 To m_intNumberOfSilos - 1
                m_strListActiveFeeder.Add(Language.Item("PP_ActiveFeedBin") & loop_active_feeder + 1)
            Next
        End If
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        MyBase.CopyData(data_direction)
        ' The active silo follows the given direction, but the quantities are always packed as
        ' TableToString.
        m_objFeedQuantityUpdate.CopyData(DataDirection.TableToString)
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' The feed quantities are sent only if the active silo was sent first, and they use the
        ' same primary and offset.
        If MyBase.TransmitData(Primery, offset) = False Then Return False

        Return CType(m_objFeedQuantityUpdate, cTable).TransmitData(Primery, offset)
    End Function


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' With no Silo device reading, row m_intNumberOfSilos becomes the active-silo combo.
        If Me.m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Read) = False Then
            dg_display.CellPresentation(m_intNumberOfSilos, 1) = New DataGridViewComboBoxCell
            ' This loop runs over silos+1 rows, so the zero-decimal format also covers the active
            ' row.
            For loop_list As Integer = 0 To m_strListActiveFeeder.Count - 1
                dg_display.CellFormat(loop_list, 1) = "{0:0}"
                dg_display.ComboCellList(m_intNumberOfSilos, 1) = m_strListActiveFeeder(loop_list)
            Next
        Else
            ' The last index stops at Count-2, which leaves exactly the silo rows.
            For loop_list As Integer = 0 To m_strListActiveFeeder.Count - 2
                dg_display.CellFormat(loop_list, 1) = "{0:0}"
            Next
        End If
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = m_intNumberOfSilos
        If Me.m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Read) = False Then
            m_intTableTotalRows = m_intNumberOfSilos + 1
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim loop_silo_num As Integer

        For loop_silo_num = 0 To m_intNumberOfSilos - 1
            ' The "#" placeholder is replaced with the 1-based silo number, so row 0 shows silo 1.
            dg_table(loop_silo_num, 0) = CType(Language.Item("Sys_FeedInv_Struct.Total_Feed_In_Silo"), Object).ToString.Replace("#", CStr(loop_silo_num + 1))
            dg_table(loop_silo_num, 1) = CObj(m_snlArrayFeedInventory(loop_silo_num))
        Next
        ' After the loop, loop_silo_num equals m_intNumberOfSilos, which is the index of the extra
        ' active-silo row.
        If Me.m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Read) = False Then
            dg_table(loop_silo_num, 0) = Language.Item("Sys_FeedInv_Struct.Active_Silo")
            dg_table(loop_silo_num, 1) = CObj(m_strListActiveFeeder(m_enumActiveSilo))
        End If
        ' Takes a snapshot of the shown values, which ValueValidation uses to restore rejected
        ' input.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim loop_silo_num As Integer
        Dim temp_val As Single

        For loop_silo_num = 0 To m_intNumberOfSilos - 1
            ' The silo's quantity goes out through WeightToTransmit, while the inventory keeps the
            ' value exactly as displayed.
            temp_val = WeightToTransmit(dg_display.Item(loop_silo_num, 1))
            m_objFeedQuantityUpdate(loop_silo_num) = temp_val
            m_snlArrayFeedInventory(loop_silo_num) = dg_display.Item(loop_silo_num, 1)
        Next
        If Me.m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Read) = False Then
            ' loop_silo_num has reached m_intNumberOfSilos here, so the value comes from the
            ' active-silo row.
            m_enumActiveSilo = dg_display.Item(loop_silo_num, 1)
        End If
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Dim silo_min_val As Object = 0
        Dim silo_max_val As Object = 0
        Dim cell_object As Object

        cell_object = dg_table(row_num, col_num)
        ' An emptied cell is reverted to the last accepted value.
        If CStr(cell_object.ToString) = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        Select Case row_num
            Case 0 To m_intNumberOfSilos - 1
                ' The cell is rejected when CheckMinus returns False or the text is not numeric.
                If Utilities.CheckMinus(cell_object) = False Or Not IsNumeric(cell_object) Then
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Exit Sub
                Else
                    silo_min_val = 0
                    ' The upper limit depends on the weight unit: 220258 for imperial pounds
                    ' (99999 kg, as WeightToTransmit sends it), 99999 otherwise.
                    If (weight_unit = WeightUnits.ImperialPounds) Then
                        silo_max_val = 220258
                    Else
                        silo_max_val = 99999
                    End If
                End If
            Case Else
                ' The active-silo row and any other row are not range-checked, and help_array is
                ' not updated for them.
                Exit Sub
        End Select

        If Utilities.CheckMinMaxValue(cell_object, silo_min_val, silo_max_val) = False Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), silo_min_val, silo_max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' The accepted value becomes the new fallback for later rejected edits.
        help_array(row_num, col_num) = cell_object
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As System.Collections.Generic.List(Of Object))
        ' Only the silo inventories are added, in silo order; the active silo is not added.
        For loop_index As Integer = 0 To m_intNumberOfSilos - 1
            VariablesList.Add(Me.m_snlArrayFeedInventory(loop_index))
        Next
    End Sub

End Class
