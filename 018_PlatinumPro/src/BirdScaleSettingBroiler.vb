' Holds the broiler scale mode as a single byte that is moved to and from the controller buffer
' and shown as one combo row in a two-column grid. CopyData carries only this byte, starting at
' buffer index 1; ConvertDataFromStructureToDataTable shows it as text and UpdateStruct stores the
' value chosen in the grid back into the field.
Imports System.Windows.Forms
Imports DalnoMex

Public Class BirdScaleSettingBroiler
    Inherits cPlatinumProTable
    Private ScaleSetting As Byte

    Public Sub New()
        m_intTableCommandID = 58
        _ShowColumnsHeader = False
        enable_send_to = True

    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim bufferIndex As Integer = 1
        Utilities.ElementConverterA(conv_buf, ScaleSetting, data_direction, bufferIndex)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Byte
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell()
        ' Offers six modes, keys "ScaleModeBro0" to "ScaleModeBro5", listed in numeric order, the
        ' same numbering that picks the text when the table is filled from the stored byte.
        For i = 0 To 5
            dg_display.ComboCellList(0, 1) = Language("ScaleModeBro" & i)
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 1
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0) = Language("BirdScaleSettingBroilerRow")
        ' The byte is appended to the key, so a stored 3 shows the text for "ScaleModeBro3".
        dg_table(0, 1) = Language("ScaleModeBro" & ScaleSetting)
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ScaleSetting = dg_display.Item(0, 1)
    End Sub

End Class
