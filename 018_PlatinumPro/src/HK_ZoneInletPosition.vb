' Reads the zone inlet table from the controller buffer into one record per inlet and shows it as
' a read-only grid of target, position and steps. The constructor picks the command ID and record
' size. CopyData fills the record list, and SetRowsAndColsNum takes its row count from the same
' device-group count. ConvertDataFromStructureToDataTable reads that list by row, so CopyData must
' run first.
Option Explicit On

Imports Ralsator.modConsts
Imports DalnoMex
Imports PlatinumPro.modCommonVariables
Imports System.Reflection.Emit

Public Class HK_ZoneInletPosition
    Inherits cPlatinumProTable

    Private Structure structZoneDef
        Dim Position As Single
        Dim Target As Byte
        Dim Steps As Byte
    End Structure
    Private m_listStructHKZone As List(Of structZoneDef)
    Private m_structZoneDef As structZoneDef

    Public Sub New(memoryVersion As Memory_Version)
        ' Memory version 22 or later uses command 303; any earlier version uses 188.
        If memoryVersion >= 22 Then
            m_intTableCommandID = 303
        Else
            m_intTableCommandID = 188
        End If
        m_listStructHKZone = New List(Of structZoneDef)
        m_structZoneDef = New structZoneDef
        m_intRecordSize = Utilities.SizeOf(m_structZoneDef)
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Integer = 1
        m_listStructHKZone.Clear()
        ' Builds one record per ZoneInletOpen device slot, reading Position, Target and Steps in
        ' that order with the same counter i, which starts at 1. The list is cleared first, so
        ' copying again replaces the records rather than adding to them.
        For jj = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("ZoneInletOpen", CType(1, TypeOfIO)) - 1
            m_structZoneDef = New structZoneDef
            Utilities.ElementConverterA(conv_buf, m_structZoneDef.Position, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structZoneDef.Target, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_structZoneDef.Steps, data_direction, i)
            m_listStructHKZone.Add(m_structZoneDef)
        Next
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 4
        ' The row count equals the number of records CopyData builds, because both use the same
        ' group count.
        m_intTableTotalRows = m_objDevicesGroupsManager.MaxDevicesInGroup("ZoneInletOpen", CType(1, TypeOfIO))
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("Target") & " %"
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("Position") & " %"
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("Steps")
        Return True
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Short = 1
        For ii = 0 To m_intTableTotalRows - 1
            m_structZoneDef = m_listStructHKZone(ii)
            ' i runs one ahead of ii because device numbers start at 1, so row 0 is labelled inlet
            ' 1 and checks device 1.
            dg_table(ii, 0, -1) = Language("Temp_Def_Inlet") & " " & (ii + 1).ToString
            dg_table(ii, 1, -1) = m_structZoneDef.Target
            If m_objDevicesGroupsManager.IsDeviceConnected("ZoneInletOpen", i, CType(1, TypeOfIO)) Then
                ' Only a connected inlet shows its position, as a whole number: 47.6 shows as 48.
                ' Any other inlet shows ---.
                dg_table(ii, 2, -1) = String.Format("{0:0}", m_structZoneDef.Position)
            Else
                dg_table(ii, 2, -1) = "---"
            End If
            dg_table(ii, 3, -1) = m_structZoneDef.Steps
            i += 1S
        Next
    End Sub
End Class
