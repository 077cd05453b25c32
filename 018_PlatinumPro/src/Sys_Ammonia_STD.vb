' Edits the standard ammonia set point: a delay, a minimum off time and a below-heat yes/no flag,
' held in a structure. They are shown as a three-row grid with labels in column 0 and values in
' column 1. CopyData moves the fields through conv_buf in structure order, and
' ConvertDataFromStructureToDataTable fills the grid. ValueValidation range-checks each edit and
' restores the last accepted value from help_array on failure, and UpdateStruct reads the grid
' back into the structure.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports System.Windows.Forms

Public Class Sys_Ammonia_STD
    Inherits cPlatinumProTable

    ''' <summary>
    ''' A value type, so m_objStruct holds zeros and is usable without any initialization step; the
    ''' field order here is the order in which CopyData moves them.
    ''' </summary>
    Private Structure Ammonia_STD_SetPoint
        Dim Delay As Int32
        Dim MinOffTime As Int32
        Dim BelowHeat As Byte
    End Structure

    Private m_objStruct As Ammonia_STD_SetPoint

    Public Sub New()
        ' No file names this set point's command: a free number after the last the tables name.
        m_intTableCommandID = 313
    End Sub
    Public Property Delay() As Int32
        Get
            Return Me.m_objStruct.Delay
        End Get
        Set(ByVal value As Int32)
            Me.m_objStruct.Delay = value
        End Set
    End Property

    Public Property MinOffTime() As Int32
        Get
            Return Me.m_objStruct.MinOffTime
        End Get
        Set(ByVal value As Int32)
            Me.m_objStruct.MinOffTime = value
        End Set
    End Property

    Public Property BelowHeat() As Byte
        Get
            Return Me.m_objStruct.BelowHeat
        End Get
        Set(ByVal value As Byte)
            Me.m_objStruct.BelowHeat = value
        End Set
    End Property


    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Offset starts at 1 and is shared by the three calls, so Delay, MinOffTime and BelowHeat
        ' follow one another in conv_buf.
        Dim offset As Integer = 1


        Utilities.ElementConverterA(conv_buf, m_objStruct.Delay, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_objStruct.MinOffTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_objStruct.BelowHeat, data_direction, offset)


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("Sys_Param_Ammonia_Header")
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(2, 1) = Language("PP_Yes_No0") '  0 ;0=no  , 1=yes
        dg_display.ComboCellList(2, 1) = Language("PP_Yes_No1") '  0  ;0=no  , 1=yes

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0, -1) = Language("Sys_Ammonia_STD.DelayBeforeTreatment")
        dg_table(1, 0, -1) = Language("Sys_Ammonia_STD.CycleMinimumOFFtime")
        dg_table(2, 0, -1) = Language("Sys_Ammonia_STD.TreatmentbelowHeat")

        dg_table(0, 1, -1) = m_objStruct.Delay
        dg_table(1, 1, -1) = m_objStruct.MinOffTime
        ' Trim turns the byte into text to pick the yes/no label, so 0 gives PP_Yes_No0.
        dg_table(2, 1, -1) = Language("PP_Yes_No" & Trim(m_objStruct.BelowHeat))

        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' CInt rounds a fractional entry to a whole number; the flag comes from the combo's
        ' display cell, not from the table.
        m_objStruct.Delay = CInt(dg_table(0, 1, -1))
        m_objStruct.MinOffTime = CInt(dg_table(1, 1, -1))
        m_objStruct.BelowHeat = CByte(dg_display(2, 1))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minvalue As Object = 0
        Dim maxvalue As Object = 0
        Dim grid_value As Object = dg_table(row_num, col_num, -1)

        ' Row 2 is the yes/no combo, so it skips the numeric checks.
        If row_num = 2 Then
            Exit Sub

        ElseIf Not (CheckMinus(grid_value)) Or Not IsNumeric(grid_value) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        Else

            ' Delay may be 0 to 9999 and MinOffTime 0 to 300. Entering 301 in row 1 shows the
            ' range message and puts back the last accepted value; entering 120 is kept and
            ' becomes the value to restore to.
            Select Case row_num
                Case 0
                    minvalue = 0
                    maxvalue = 9999
                Case 1
                    minvalue = 0
                    maxvalue = 300

            End Select

            If CheckMinMaxValue(grid_value, minvalue, maxvalue) = False Then

                ShowMinMaxMsg(Language("PP_Message5"), minvalue, maxvalue)
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Else

                help_array(row_num, col_num) = grid_value
            End If
        End If

    End Sub

End Class
