' Holds one byte-sized CO2 treatment flag for the table sent with command 134, and moves it
' between the shared conversion buffer and a grid with one row and two columns. The flag is read
' from the controller through the base ReadData and unpacked by CopyData.
' ConvertDataFromStructureToDataTable and PrepareGridForDisplay show it as a Yes/No combo, and
' UpdateStruct writes it back from the grid cell.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class Sys_CO2
    Inherits cPlatinumTable

    Public m_intCO2Treatment As Byte

#Region "Initialization and Defaults"

    Sub New()
        MyBase.m_intTableCommandID = 134
        MyBase.m_strTableName = "Sys_Param_CO2"
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' On ARM controller types the table payload size is set to the length of the single Byte
        ' field, which is one byte.
        If m_boolArmControllerType Then
            m_intTotalTableDataSize = Len(m_intCO2Treatment)
        End If

    End Sub

#End Region

#Region "Table properties"

#End Region

#Region "Classic functions"

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean

        ' The caller's offset is ignored, so this table is always read from offset 0.
        Return MyBase.ReadData(Primary, 0)

    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' The field is taken from buffer position 1, in the byte order the base class reports.
        Utilities.ElementConverter(conv_buf, m_intCO2Treatment, data_direction, 1, MyBase.IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' Setting columns style
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell

        ' combobox list 
        dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No0")
        dg_display.ComboCellList(0, 1) = Language.Item("PP_Yes_No1")

        Return True

    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As datagridDisplay) As Boolean


    End Function

    Public Overrides Sub SetRowsAndColsNum()

        Me.m_intTableTotalRows = 1
        Me.m_intTableTotalColumns = 2


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)


        dg_table(0, 0) = Language.Item("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
        ' The stored value picks the text key, so 0 shows "PP_Yes_No0" and 1 shows "PP_Yes_No1".
        dg_table(0, 1) = Language.Item("PP_Yes_No" & m_intCO2Treatment)

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_intCO2Treatment = dg_display.Item(0, 1)

    End Sub

#End Region

End Class
