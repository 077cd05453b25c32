' Edits one controller setting of four short integers, sent under command ID 157: a fan choice, a
' ramping time, a ventilation change and a minimum off time. InitializeTable builds the fan name
' list before anything else runs, and the stored Fan value is a position in that list. CopyData
' moves the four fields to or from conv_buf. ConvertDataFromStructureToDataTable fills a four-row
' grid of label and value, and UpdateStruct reads the grid back into the fields. ValueValidation
' checks each edited value against a range for its row and restores the last accepted value from
' help_array when the check fails.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Public Class Sys_MinimumVentAndRampingTimer
    Inherits cPlatinumTable
    Private Structure Sys_MinimumVentAndRampingTimer_Struct
        Dim Fan As Int16
        Dim RampingTime As Int16
        Dim VentilationChange As Int16
        Dim MinimumOff As Int16
    End Structure
    ''' <summary>
    ''' Position 0 is always NONE, and the fans follow in order, so the stored Fan value is an index
    ''' into this list.
    ''' </summary>
    Protected m_listStrFans As New List(Of String)
    Dim m_objStruct As Sys_MinimumVentAndRampingTimer_Struct
    Sub New()
        MyBase.New()
        m_intTableCommandID = 157
        _ShowColumnsHeader = False
    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listStrFans.Add(Me.GetRelayLanguageString(Relays.NONE))
        ' GetValues returns the enum values sorted by numeric value, so Fan = 1 means the
        ' lowest-valued relay in the fan range.
        For Each _fan As Relays In [Enum].GetValues(GetType(Relays)).Cast(Of Relays).Distinct()
            ' This range depends on the Relays enum keeping the fans between TUN_FAN1 and
            ' EXH_FAN10; Distinct lists a code once, whatever aliases it has.
            If _fan >= Relays.TUN_FAN1 And _fan <= Relays.EXH_FAN10 Then
                m_listStrFans.Add(Me.GetRelayLanguageString(_fan))
            End If
        Next
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The four calls share one index that starts at 1, so reordering them changes where each
        ' field sits in conv_buf.
        Dim index As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_objStruct.Fan, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.RampingTime, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.VentilationChange, data_direction, index)
        Utilities.ElementConverterA(conv_buf, m_objStruct.MinimumOff, data_direction, index)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        ' The fan value cell becomes a drop-down, and each name is passed to ComboCellList in list
        ' order.
        dg_display.CellPresentation(0, 1) = New Windows.Forms.DataGridViewComboBoxCell
        For index_fans As Integer = 0 To m_listStrFans.Count - 1
            dg_display.ComboCellList(0, 1) = m_listStrFans.Item(index_fans)
        Next
        Return True
    End Function
    ''' <summary>
    ''' sets the number of rows and columns in the table
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 4
        m_intTableTotalColumns = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Fan must be in 0..Count-1 of m_listStrFans, or the List indexer throws.
        dg_table(0, 1) = m_listStrFans(m_objStruct.Fan)
        dg_table(0, 0) = Language.Item("Sys_MinimumVentAndRampingTimer_Struct.Fan")
        dg_table(1, 0) = Language.Item("Sys_MinimumVentAndRampingTimer_Struct.RampingTime")
        dg_table(2, 0) = Language.Item("Sys_MinimumVentAndRampingTimer_Struct.VentilationChange")
        dg_table(3, 0) = Language.Item("Sys_MinimumVentAndRampingTimer_Struct.MinimumOff")
        dg_table(1, 1) = m_objStruct.RampingTime
        dg_table(2, 1) = m_objStruct.VentilationChange
        dg_table(3, 1) = m_objStruct.MinimumOff
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Fan is taken from the display grid's combo cell, while the three numeric rows come from
        ' dg_table; each value becomes an Int16 on assignment.
        m_objStruct.Fan = dg_display(0, 1)
        m_objStruct.RampingTime = dg_table(1, 1)
        m_objStruct.VentilationChange = dg_table(2, 1)
        m_objStruct.MinimumOff = dg_table(3, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim grid_value As Object
        grid_value = dg_table(row_num, col_num)
        If row_num = 0 Then 'fan - user can select from list, no validation.
            Exit Sub
        End If
        ' A value that fails CheckMinus or is not numeric is replaced by the copy kept in
        ' help_array, and no range message is shown.
        If Not (Utilities.CheckMinus(grid_value)) Or Not IsNumeric(grid_value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        Select Case row_num
            Case 1  'RampingTime
                min_value = 10
                max_value = 300
            Case 2  'VentilationChange
                min_value = 5
                max_value = 50
            Case 3  'MinimumOff
                min_value = 10
                max_value = 300
            ' Rows outside 1..3 get no range check, so help_array is not updated for them.
            Case Else
                Exit Sub
        End Select
        ' For example, a RampingTime of 5 is below 10, and a VentilationChange of 60 is above 50;
        ' either one shows the message and the cell goes back to its previous value.
        If Not (Utilities.CheckMinMaxValue(grid_value, min_value, max_value)) Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Only an accepted value becomes the new fallback for later reverts.
            help_array(row_num, col_num) = grid_value
            Exit Sub
        End If
    End Sub

End Class
