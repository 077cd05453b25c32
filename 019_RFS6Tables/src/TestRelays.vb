' Shows the on/off state of three relays in a two-column grid of label and state. For table
' version 1, CopyData reads ten relay bytes into m_Relays, and the grid shows the entries at
' positions 1, 3 and 5.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio

Public Class TestRelays
    Inherits cRFS6Table

    Private m_Relays As TestRelays_Struct
    Dim m_dgt As datagridTable

    Public Sub New()
        ' The array must exist before CopyData writes into it; Initialize gives it 11 slots, 0 to
        ' 10.
        m_Relays.Initialize()
        m_intTableCommandID = 17

        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' Conversion starts at offset 1 of conv_buf and fills slots 0 to 9.
        Dim index As Integer = 1
        For i As Byte = 0 To 9
            ElementConverter(conv_buf, m_Relays.Relays(i), data_direction, index, IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then Return DisplayDataGridVer1(dg_display)
        Return True
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(1).ReadOnly = True

        ' Labels go in column 0 of the three rows, and the states are added in column 1.
        dg_display.Item(0, 0) = Language("RFS6_Test0")
        dg_display.Item(1, 0) = Language("RFS6_Test1")
        dg_display.Item(2, 0) = Language("RFS6_Test2")

        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then UpdateDataGridVer1(dg_table)

    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        ' The relay byte is appended to the key, so a value of 1 looks up RFS6_OFF_ON1.
        dg_table.AddData(Language("RFS6_OFF_ON" & m_Relays.Relays(1)), 0, 1)
        dg_table.AddData(Language("RFS6_OFF_ON" & m_Relays.Relays(3)), 1, 1)
        dg_table.AddData(Language("RFS6_OFF_ON" & m_Relays.Relays(5)), 2, 1)
    End Sub

    Structure TestRelays_Struct
        Dim Relays() As Byte
        Public Sub Initialize()
            ReDim Relays(0 To 10)
        End Sub
    End Structure

End Class
