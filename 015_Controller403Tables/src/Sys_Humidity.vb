' Holds two byte settings for a version 2 table, Humidity_Hyst and Humidity_Below_heat, in a
' private Sys_Humidity_struct. It moves them between conv_buf, a two-row grid and two public
' properties. The grid shows the hysteresis as a number in row 0 and the below-heat flag as a
' yes/no combo in row 1, the flag's value choosing the language key PP_Yes_No0 or PP_Yes_No1.
' UpdateStruct reads both rows back, while validation range-checks only row 0 and restores from
' help_array on failure. Each dispatcher acts only when Table_Version is 2.
Imports SolnoLio

Public Class Sys_Humidity
    Inherits cTable
    ''' <summary>
    ''' Private, so code outside the class reaches these fields only through HumidityHyst and
    ''' HumidityBelowheat.
    ''' </summary>
    Private m_structHumidty As Sys_Humidity_struct

#Region "Constructor"
    Public Sub New()
        MyBase.new()
        Me.m_intTableCommandID = 108
        Me._ShowColumnsHeader = False
        Me.m_strTableName = ""
    End Sub

#End Region

#Region "DATA CONVERSION"
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 2 Then
            CopyDataVer2(data_direction)
        End If

    End Sub
    ''' <summary>
    ''' Hysteresis first, then the below-heat flag, one element each, both in the same
    ''' data_direction.
    ''' </summary>
    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Dim length As Integer = 1
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structHumidty.Humidity_Hyst, data_direction, length)
        DalnoMex.Utilities.ElementConverterA(conv_buf, m_structHumidty.Humidity_Below_heat, data_direction, length)
    End Sub

#End Region

#Region "USER INTERFACE"
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 2 Then
            Return DisplayDataGridVer2(dg_display)
        End If
    End Function
    ''' <summary>
    ''' Reads and writes the struct directly, without the grid or validation, so the 1 to 10 limit
    ''' of row 0 does not apply here.
    ''' </summary>
    Public Property HumidityHyst() As Byte
        Get
            Return m_structHumidty.Humidity_Hyst
        End Get
        Set(ByVal value As Byte)
            m_structHumidty.Humidity_Hyst = value
        End Set
    End Property

    Public Property HumidityBelowheat() As Byte
        Get
            Return m_structHumidty.Humidity_Below_heat
        End Get
        Set(ByVal value As Byte)
            m_structHumidty.Humidity_Below_heat = value
        End Set
    End Property
    Private Function DisplayDataGridVer2(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Row 1 becomes a combo box given the PP_Yes_No0 and PP_Yes_No1 texts, the same keys that
        ' UpdateDataGridVer2 builds from the flag value.
        dg_display.CellPresentation(1, 1) = New Windows.Forms.DataGridViewComboBoxCell()
        dg_display.ComboCellList(1, 1) = Language("PP_Yes_No0")
        dg_display.ComboCellList(1, 1) = Language("PP_Yes_No1")
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 2 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 2
        End If
    End Sub

#End Region

#Region "CONVERT DATA FROM Humidity STRUCTURE TO DATAGRID"
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 2 Then
            UpdateDataGridVer2(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Labels use the keys PP_Set_Points14 and PP_Set_Points15 for rows 0 and 1.
            dg_table(i, 0) = Language("PP_Set_Points" + CType((i + 14), String))
        Next

        dg_table(0, 1) = m_structHumidty.Humidity_Hyst
        ' The flag picks the text key: 0 gives PP_Yes_No0 and 1 gives PP_Yes_No1, matching the
        ' entries loaded into the combo.
        dg_table(1, 1) = Language("PP_Yes_No" + CType(m_structHumidty.Humidity_Below_heat, String))

        UpdateHelpArray(dg_table)
    End Sub

#End Region

#Region "CONVERT DATA FROM DATAGRID TO Humidity STRUCTURE"

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 2 Then
            UpdateStructVer2(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer2(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        m_structHumidty.Humidity_Hyst = CType(dg_table(0, 1), Byte)
        ' The flag is read from dg_display's cell at row 1, column 1 and converted to Byte, while
        ' the hysteresis comes from dg_table.
        m_structHumidty.Humidity_Below_heat = CType(dg_display(1, 1), Byte)
    End Sub

#End Region

#Region "CHECK THAT DATA IN CELL IS VALID"
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 2 Then
            ValueValidationVer2(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0

        Dim val As Object = dg_table(row_num, col_num)
        ' Row 1 is the yes/no combo, so it skips the blank, numeric and range checks entirely.
        If row_num = 1 Then
            Return
        End If

        If val.ToString() = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        If (Not DalnoMex.Utilities.CheckMinus(val)) Or Not IsNumeric(val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        Dim i As Integer = row_num
        Select Case i
            ' Only row 0 has limits, 1 to 10; an accepted value is stored in help_array as the new
            ' fallback.
            Case 0
                min_val = 1
                max_val = 10
                Exit Select
        End Select

        If Not DalnoMex.Utilities.CheckMinMaxValue(val, min_val, max_val) Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = val
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Both fields are Byte, so a hysteresis value can only be a whole number from 0 to 255 before
    ''' the grid's 1 to 10 check.
    ''' </summary>
    Private Structure Sys_Humidity_struct
        Public Humidity_Hyst As Byte
        Public Humidity_Below_heat As Byte
    End Structure
End Class
