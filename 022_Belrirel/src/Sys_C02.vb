' Edits a single CO2 treatment setting, shown as a yes/no combo box in a one-row, two-column grid.
' CopyData moves that one byte between the transfer buffer and m_intCO2Treatment.
' ConvertDataFromStructureToDataTable picks the displayed key from the byte, and UpdateStruct
' reads the display cell back into it. Reads and transmits always use offset zero, whatever offset
' the caller passes.
Imports System.Windows.Forms

Public Class Sys_C02 : Inherits SolnoLio.cTable

    Private m_intCO2Treatment As Byte


    Public Sub New()
        MyBase.New()
        m_intTableCommandID = &H1D
        Me.m_strTableName = "Sys_Param_CO2_Header"
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' The offset argument is ignored, and the table is read from offset 0.
        Return MyBase.ReadData(Primary, 0US)
    End Function


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Only this one byte is converted, so the whole table is a single value.
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_intCO2Treatment, data_direction,
                                                     1, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Const Centered = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = Centered
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Turns the value cell into a combo box whose entries come from the yes/no label keys.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(0, 1) = Language("PPE_Combo_Yes_No0")

        dg_display.ComboCellList(0, 1) = Language("PPE_Combo_Yes_No1")

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalRows = 1
        Me.m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        dg_table(0, 0) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
        ' The stored byte selects the key, so 0 shows PPE_Combo_Yes_No0 and 1 shows
        ' PPE_Combo_Yes_No1.
        dg_table(0, 1) = Language("PPE_Combo_Yes_No" & Me.m_intCO2Treatment)
        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' Reads the display cell rather than dg_table and converts it with CByte.
        Me.m_intCO2Treatment = CByte(dg_display.Item(0, 1))


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        ' Like ReadData, this passes offset 0 whatever offset is given.
        Return MyBase.TransmitData(Primery, 0US)
    End Function


End Class
