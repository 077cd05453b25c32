' Holds a CO2 set point of three values and moves them between the conv_buf byte buffer and a
' two-column grid. CopyData packs or unpacks m_objStruct through conv_buf.
' ConvertDataFromStructureToDataTable writes labels and values into the grid and then calls
' UpdateHelpArray. ValueValidation checks each edited cell and, on bad input, restores the cell
' from help_array. UpdateStruct copies the edited grid back into the structure.
Imports DalnoMex

Public Class Sys_CO2_STD
    Inherits cPlatinumProTable

    Private Structure CO2_STD_SetPoint
        Dim Delay As Integer
        Dim MinOffTime As Integer
        Dim BelowHeat As Byte
    End Structure
    ''' <summary>
    ''' The one store of the set point values, shared by the properties, CopyData and the grid
    ''' methods.
    ''' </summary>
    Dim m_objStruct As CO2_STD_SetPoint

    Public Sub New()
        ' No file names this set point's command: a free number after the last the tables name.
        m_intTableCommandID = 312
    End Sub

#Region "My Interface"
    Public Property Delay() As Integer
        Get
            Return (m_objStruct.Delay)
        End Get
        Set(ByVal value As Integer)
            m_objStruct.Delay = value
        End Set
    End Property
    Public Property MinOffTime() As Integer
        Get
            Return (m_objStruct.MinOffTime)
        End Get
        Set(ByVal value As Integer)
            m_objStruct.MinOffTime = value
        End Set
    End Property
    Public Property BelowHeat() As Byte
        Get
            Return (m_objStruct.BelowHeat)
        End Get
        Set(ByVal value As Byte)
            m_objStruct.BelowHeat = value
        End Set
    End Property
#End Region

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Offset starts at 1, and the order of these three calls must match the buffer layout for
        ' both directions.
        Dim offset As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_objStruct.Delay, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_objStruct.MinOffTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_objStruct.BelowHeat, data_direction, offset)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Sys_Param_CO2_Header"))
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' Row 2 is a combo with two entries, indexed 0 and 1 to match the stored BelowHeat value.
        dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(2, 1) = Language("PP_Yes_No0")
        dg_display.ComboCellList(2, 1) = Language("PP_Yes_No1")
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return (True)

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' There is one label column and one value column, with a row per structure field.
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("Sys_CO2_STD.DelayBeforeTreatment")
        dg_table(1, 0) = Language("Sys_CO2_STD.CycleMinimumOFFtime")
        dg_table(2, 0) = Language("Sys_CO2_STD.TreatmentbelowHeat")
        dg_table(0, 1) = m_objStruct.Delay
        dg_table(1, 1) = m_objStruct.MinOffTime
        ' The Byte is turned into text to build a language key, so a BelowHeat of 1 looks up
        ' "PP_Yes_No1".
        dg_table(2, 1) = Language("PP_Yes_No" & Trim(m_objStruct.BelowHeat))
        MyBase.UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable,
    ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_objStruct.Delay = dg_table(0, 1)
        m_objStruct.MinOffTime = dg_table(1, 1)
        m_objStruct.BelowHeat = dg_display(2, 1)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim max_val = 0
        Dim min_val = 0
        Dim val = dg_table(row_num, col_num)

        ' Row 2 holds a combo choice, so the numeric and range checks below do not apply to it.
        If row_num = 2 Then Return

        ' Input that fails either check is put back to its help_array value without any message.
        If Utilities.CheckMinus(val) = False Or _
        IsNumeric(val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        ' Entering 301 in row 1 is over its 300 limit, so it shows the range message and restores
        ' the earlier value.
        Select Case row_num
            Case 0
                min_val = 0
                max_val = 9999
            Case 1
                min_val = 0
                max_val = 300
        End Select

        If Utilities.CheckMinMaxValue(val, min_val, max_val) = False Then
            Utilities.ShowMinMaxMsg(CStr(Language("PP_Message5")), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        ' An accepted value becomes the fallback for the next bad edit of this cell.
        help_array(row_num, col_num) = val

    End Sub

End Class
