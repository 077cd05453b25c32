' Holds breeder bird-weight settings, a weight offset and a growth-curve choice for each sex, and
' moves them between a device buffer and a six-row grid. CopyData reads or writes two Single
' offsets and then two Byte curve indexes in a fixed order starting at buffer index 1. For display
' the offsets are divided by 1000 and passed through WeightToView, and curve indexes become combo
' captions; UpdateStruct reverses this, multiplying by 1000 after WeightToTransmit and taking
' curve indexes from the display grid. ValueValidation checks only the offset rows, holding them
' to -2 to 2 in displayed units.
Imports DalnoMex
Public Class Sys_BirdWeight_Breeder
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Female curve indexes run from 0 to 6, the same count as the seven SysBirdWeightFemale
    ''' captions added to the combo.
    ''' </summary>
    Private Enum FemaleCurve
        Custom_Female = 0
        Cobb500FFDarkOut_Female = 1
        Cobb500FFDarkOpenSided_Female = 2
        Cobb500FFSlowDark_Female = 3
        Cobb500FFSlowOpen_Female = 4
        Cobb700_Female = 5
        Ross708F = 6
    End Enum

    Private Enum MaleCurve
        Custom_Male = 0
        CobbMV = 1
        Ross708M = 2
    End Enum

    ''' <summary>
    ''' Offsets are kept scaled up by 1000 relative to what the grid shows; curve fields hold
    ''' 0-based list indexes.
    ''' </summary>
    Private Structure SysBirdWeightBre
        Dim FemaleCurveOffset As Single
        Dim MaleCurveOffset As Single
        Dim FemaleCurve As Byte
        Dim MaleCurve As Byte
    End Structure

    Private Sys_BirdWeigh As SysBirdWeightBre

    Public Sub New()
        m_intTableCommandID = &H98
        enable_send_to = True
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        Dim start_index As Integer = 1
        ' Two Singles are followed by two Bytes; this order and the start index define the buffer
        ' layout.
        Utilities.ElementConverterA(conv_buf, Sys_BirdWeigh.FemaleCurveOffset, data_direction, start_index)
        Utilities.ElementConverterA(conv_buf, Sys_BirdWeigh.MaleCurveOffset, data_direction, start_index)
        Utilities.ElementConverterA(conv_buf, Sys_BirdWeigh.FemaleCurve, data_direction, start_index)
        Utilities.ElementConverterA(conv_buf, Sys_BirdWeigh.MaleCurve, data_direction, start_index)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.SetRowAsHeader(0)

        ' Kilogram offsets show three decimals and other units two, so an offset of 0.25 appears
        ' as 0.250 in Kg.
        If WeightUnit = WeightUnits.Kg Then
            dg_display.CellFormat(1, 1) = "{0:0.000}"
        Else
            dg_display.CellFormat(1, 1) = "{0:0.00}"
        End If

        ' Row 2's value cell becomes a combo whose entries are added in index order 0 to 6, so
        ' list position matches the stored curve byte.
        dg_display.CellPresentation(2, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.ComboCellList(2, 1) = Language.Item("SysBirdWeightFemale0")
        dg_display.ComboCellList(2, 1) = Language.Item("SysBirdWeightFemale1")
        dg_display.ComboCellList(2, 1) = Language.Item("SysBirdWeightFemale2")
        dg_display.ComboCellList(2, 1) = Language.Item("SysBirdWeightFemale3")
        dg_display.ComboCellList(2, 1) = Language.Item("SysBirdWeightFemale4")
        dg_display.ComboCellList(2, 1) = Language.Item("SysBirdWeightFemale5")

        dg_display.ComboCellList(2, 1) = Language.Item("SysBirdWeightFemale6")

        dg_display.SetRowAsHeader(3)

        If WeightUnit = WeightUnits.Kg Then
            dg_display.CellFormat(4, 1) = "{0:0.000}"
        Else
            dg_display.CellFormat(4, 1) = "{0:0.00}"
        End If


        ' The male combo gets three entries, indexes 0 to 2.
        dg_display.CellPresentation(5, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.ComboCellList(5, 1) = Language.Item("SysBirdWeightMale0")
        dg_display.ComboCellList(5, 1) = Language.Item("SysBirdWeightMale1")
        dg_display.ComboCellList(5, 1) = Language.Item("SysBirdWeightMale2")

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 6

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language.Item("HotKeyBirdScaleBreeder0")
        dg_table(1, 0) = Language.Item("SysBirdWeightRow0")
        dg_table(2, 0) = Language.Item("SysBirdWeightRow1")
        dg_table(3, 0) = Language.Item("HotKeyBirdScaleBreeder1")
        dg_table(4, 0) = Language.Item("SysBirdWeightRow0")
        dg_table(5, 0) = Language.Item("SysBirdWeightRow1")

        dg_table(0, 1) = ""
        ' A stored offset of 250 becomes 0.25 before WeightToView applies the chosen unit.
        dg_table(1, 1) = WeightToView(Sys_BirdWeigh.FemaleCurveOffset / 1000)
        ' The caption key is built from the stored index, so FemaleCurve 3 shows the
        ' SysBirdWeightFemale3 text.
        dg_table(2, 1) = Language.Item("SysBirdWeightFemale" & Sys_BirdWeigh.FemaleCurve)
        dg_table(3, 1) = ""
        dg_table(4, 1) = WeightToView(Sys_BirdWeigh.MaleCurveOffset / 1000)
        dg_table(5, 1) = Language.Item("SysBirdWeightMale" & Sys_BirdWeigh.MaleCurve)

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' The reverse of display: a shown 0.25 becomes 250 after WeightToTransmit.
        Sys_BirdWeigh.FemaleCurveOffset = WeightToTransmit(dg_table(1, 1) * 1000)
        ' The curve is read from the display grid rather than the data table, because the table
        ' cell holds caption text.
        Sys_BirdWeigh.FemaleCurve = dg_display(2, 1)
        Sys_BirdWeigh.MaleCurveOffset = WeightToTransmit(dg_table(4, 1) * 1000)
        Sys_BirdWeigh.MaleCurve = dg_display(5, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim Min As Object = 0
        Dim Max As Object = 0
        Dim ValueToCheck As Object = dg_table(row_num, col_num)

        ' Rows 2 and 5 are the curve combos, which limit input to their lists, so they skip
        ' numeric checks.
        If row_num = 2 Or row_num = 5 Then
            Exit Sub
        End If

        'Check Empty values
        If Not IsNumeric(ValueToCheck) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Unlike the scale setting, negatives are allowed here: offsets must lie in -2 to 2 in
        ' displayed units, before the ×1000 scaling.
        Min = -2
        Max = 2

        If Not Utilities.CheckMinMaxValue(ValueToCheck, Min, Max) Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), Min, Max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Accepted values replace the help_array fallback so later rejections revert to them.
            help_array(row_num, col_num) = ValueToCheck
        End If


    End Sub
End Class
