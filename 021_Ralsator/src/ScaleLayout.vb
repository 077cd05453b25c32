Imports DalnoMex
Imports SolnoLio

''' <summary>
''' What stands on each of the four scale channels (Installed_Scales: none, a bird scale or a feed
''' bin), sent with command 56, one byte a channel. ScaleCalibration and ScaleTest name each
''' channel by it; a feed bin on any channel marks the silo as selected for the program.
''' </summary>
Public Class ScaleLayout
    Inherits cPlatinumTable

    Private m_arrInstalledScales(3) As Installed_Scales
    Private m_boolSiloSelected As Boolean = False

    Public Sub New()
        m_intTableCommandID = 56
        _ShowColumnsHeader = True
    End Sub

    Default Public ReadOnly Property item(ByVal i As Integer) As Installed_Scales
        Get
            ' A channel past the fourth has nothing installed.
            If i > m_arrInstalledScales.Length - 1 Then
                Return Installed_Scales.NONE
            End If
            Return m_arrInstalledScales(i)
        End Get
    End Property

    Public ReadOnly Property SiloSelected() As Boolean
        Get
            Return m_boolSiloSelected
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim j As Integer
        Dim l_value As Byte
        Dim converters_count As Integer = 1

        m_boolSiloSelected = False
        For j = 0 To m_arrInstalledScales.Length - 1
            l_value = m_arrInstalledScales(j)
            ElementConverterA(conv_buf, l_value, data_direction, converters_count)
            m_arrInstalledScales(j) = l_value
            If m_arrInstalledScales(j) >= Installed_Scales.FEED_BIN_1 Then
                m_boolSiloSelected = True
            End If
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim j As Integer
        Dim i As Installed_Scales

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Channel")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Type")
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' The list holds the types in their order, so the chosen position is the type's value.
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        For j = 0 To m_intTableTotalRows - 1
            For i = Installed_Scales.NONE To Installed_Scales.FEED_BIN_4
                dg_display.ComboCellList(j, 1) = Language("PP_ScaleLayoutCombo_" & i.ToString)
            Next
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = m_arrInstalledScales.Length
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = i + 1
            dg_table(i, 1) = Language("PP_ScaleLayoutCombo_" & m_arrInstalledScales(i).ToString)
        Next
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer

        ' The silo flag follows only the types chosen in this edit.
        m_boolSiloSelected = False
        For i = 0 To m_intTableTotalRows - 1
            m_arrInstalledScales(i) = CInt(dg_display.Item(i, 1))
            If m_arrInstalledScales(i) >= Installed_Scales.FEED_BIN_1 Then
                m_boolSiloSelected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Nothing to check: the channel column is read-only and the type column a list.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
    End Sub

    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        VariablesList.Add(m_boolSiloSelected)
    End Sub

End Class
