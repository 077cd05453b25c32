' Edits a breeder bird weight table that has two layouts, chosen by CurveSelectorBre. In
' Female_Male_ADGain mode it is a 2×2 grid of the female and male auto values; otherwise it is a
' 71-row day/female/male curve. CopyData converts Weight through conv_buf in the given direction.
' ConvertDataFromStructureToDataTable fills the grid from Weight and snapshots it with
' UpdateHelpArray, ValueValidation checks each edited cell against that snapshot, and UpdateStruct
' writes the grid back into Weight. SetRowsAndColsNum and PrepareGridForDisplay must see the same
' selector value as the conversion methods, or the grid size and the indices used will not match.
Option Explicit On
Imports DalnoMex
Imports System.Windows.Forms
Public Class BirdWeightBreeder
    Inherits cPlatinumProTable

    ''' <summary>
    ''' CURVE is the last array index, not a count: arrays declared with (CURVE) hold 71 entries,
    ''' days 0 through 70, which is why SetRowsAndColsNum uses CURVE + 1 rows.
    ''' </summary>
    Public Const CURVE As Integer = 70
    ''' <summary>
    ''' Curve weights are kept as whole thousandths in UInt16, while the two auto values are Single
    ''' and need no scaling.
    ''' </summary>
    Public Class Weight_Struct
        Public FemaleAuto As Single
        Public MaleAuto As Single
        Public CurveDay(CURVE) As Int16

        Public FemaleWeight(CURVE) As UInt16
        Public MaleWeight(CURVE) As UInt16
    End Class
    ''' <summary>
    ''' Every layout and conversion decision in this class reads this getter, which returns the
    ''' selector held by m_objProgramSetup at the moment of the call.
    ''' </summary>
    Public Property CurveSelectorBre As CurveSelectorBre
        Set(ByVal Value As CurveSelectorBre)
            m_enumCurveSelectorBre = Value
        End Set
        Get
            Return m_objProgramSetup.CurveSelectorBre
        End Get
    End Property
    Public Weight As New Weight_Struct
    Public Sub New()
        m_intTableCommandID = 311
        enable_send_to = True
        _ShowColumnsHeader = True
        m_boolReadTableSizeFromController = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub
    ''' <summary>
    ''' The order here is the buffer layout: the two auto values first, then for each of the 71 days
    ''' the day, female weight and male weight interleaved. Reordering, retyping or resizing any
    ''' field shifts every value after it.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim key_len As Integer = 1
        Utilities.ElementConverterA(conv_buf, Weight.FemaleAuto, data_direction, key_len)
        Utilities.ElementConverterA(conv_buf, Weight.MaleAuto, data_direction, key_len)
        For II As Integer = 0 To CURVE
            Utilities.ElementConverterA(conv_buf, Weight.CurveDay(II), data_direction, key_len)
            Utilities.ElementConverterA(conv_buf, Weight.FemaleWeight(II), data_direction, key_len)
            Utilities.ElementConverterA(conv_buf, Weight.MaleWeight(II), data_direction, key_len)
        Next

    End Sub

    ''' <summary>
    ''' Weight columns show three decimals in lbs and two otherwise, while the day column is always
    ''' a whole number.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If WeightUnit = WeightUnits.lbs Then
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.ColumnFormat(1) = "{0:0.000}"
            dg_display.ColumnFormat(2) = "{0:0.000}"
        Else
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.ColumnFormat(1) = "{0:0.00}"
            dg_display.ColumnFormat(2) = "{0:0.00}"
        End If
        ' In Female_Male_ADGain only the label column is locked. In the curve layout the day
        ' column is always locked, and the selector picks the editable weights: Female leaves only
        ' male, Male leaves only female, FemaleAuto locks both, and MaleAuto leaves both open.
        Select Case CurveSelectorBre

            Case CurveSelectorBre.Female_Male_ADGain

                dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).ReadOnly = True
                dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Description"))
                dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("PP_Value"))

            Case Else

                dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Day"))
                dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("HotKeyBirdScaleBreeder0"))
                dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Language("HotKeyBirdScaleBreeder1"))
                If CurveSelectorBre = CurveSelectorBre.Female Then
                    dg_display.TheDataGrid.Columns(0).ReadOnly = True
                    dg_display.TheDataGrid.Columns(1).ReadOnly = True
                ElseIf CurveSelectorBre = CurveSelectorBre.FemaleAuto Then
                    dg_display.TheDataGrid.Columns(0).ReadOnly = True
                    dg_display.TheDataGrid.Columns(1).ReadOnly = True
                    dg_display.TheDataGrid.Columns(2).ReadOnly = True
                ElseIf CurveSelectorBre = CurveSelectorBre.Male Then
                    dg_display.TheDataGrid.Columns(0).ReadOnly = True
                    dg_display.TheDataGrid.Columns(2).ReadOnly = True
                ElseIf CurveSelectorBre = CurveSelectorBre.MaleAuto Then
                    dg_display.TheDataGrid.Columns(0).ReadOnly = True
                End If

        End Select

        Return True
    End Function

    ''' <summary>
    ''' Female_Male_ADGain gives 2 rows by 2 columns (label, value), and any other selector gives 71
    ''' rows by 3 columns, matching the index ranges used by the conversion loops.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Select Case CurveSelectorBre

            Case CurveSelectorBre.Female_Male_ADGain
                m_intTableTotalRows = 2
                m_intTableTotalColumns = 2
            Case Else
                m_intTableTotalRows = CURVE + 1
                m_intTableTotalColumns = 3
        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Select Case CurveSelectorBre
            Case CurveSelectorBre.Female_Male_ADGain
                dg_table(0, 0) = Language("BirdWeightFemaleAuto")
                dg_table(1, 0) = Language("BirdWeightMaleAuto")
                dg_table(0, 1) = WeightToView(Weight.FemaleAuto)
                dg_table(1, 1) = WeightToView(Weight.MaleAuto)
            Case Else

                ' Stored thousandths are divided by 1000 before WeightToView, so a stored 2350
                ' becomes 2.35.
                For day As Integer = 0 To CURVE
                    dg_table(day, 0) = Weight.CurveDay(day)
                    dg_table(day, 1) = WeightToView(Weight.FemaleWeight(day) / 1000)
                    dg_table(day, 2) = WeightToView(Weight.MaleWeight(day) / 1000)
                Next
        End Select


        ' The snapshot must be retaken after every fill, because ValueValidation restores rejected
        ' cells from it.
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Reverses ConvertDataFromStructureToDataTable for the same selector, and leaves dg_display
    ''' and AbortTransmit untouched.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case CurveSelectorBre
            Case CurveSelectorBre.Female_Male_ADGain
                Weight.FemaleAuto = WeightToTransmit(CSng(dg_table(0, 1)))
                Weight.MaleAuto = WeightToTransmit(CSng(dg_table(1, 1)))
            Case Else

                For day As Integer = 0 To CURVE

                    Weight.CurveDay(day) = CType(dg_table(day, 0), Int16)
                    ' The cell is multiplied by 1000 before WeightToTransmit, so 2.35 becomes
                    ' 2350. CType then rounds the Single to an integer and raises
                    ' OverflowException for a result outside 0..65535.
                    Weight.FemaleWeight(day) = CType(WeightToTransmit(CSng(dg_table(day, 1) * 1000)), UInt16)
                    Weight.MaleWeight(day) = CType(WeightToTransmit(CSng(dg_table(day, 2) * 1000)), UInt16)
                Next

        End Select

    End Sub

    ''' <summary>
    ''' Accepts or rejects one edited cell, and every rejection path writes the last accepted value
    ''' from help_array back into the cell.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim val_tmp As [Object] = dg_table(row_num, col_num)
        ' check whether the value in the current cell is empty
        If (dg_table(row_num, col_num).ToString = "") Then
            ' returen the last value that keept in the array
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' check whether minus sign was user
        If (Not Utilities.CheckMinus(val_tmp)) Or Not (IsNumeric(val_tmp)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' The day column is limited to 0 through 500. Weight and auto value cells are limited to 0
        ' through WeightToView(30), so the upper bound follows the display unit, and a col_num
        ' outside 0..2 leaves both limits at 0.
        Select Case CurveSelectorBre

            Case CurveSelectorBre.Female_Male_ADGain
                min_val = 0
                max_val = WeightToView(30)
            Case Else
                Select Case col_num
                    Case 0
                        min_val = 0
                        max_val = 500
                    Case 1, 2
                        min_val = 0
                        max_val = WeightToView(30)
                End Select
        End Select
        ' check the min max values
        If (Utilities.CheckMinMaxValue(val_tmp, min_val, max_val)) Then
            dg_table(row_num, col_num) = val_tmp
            help_array(row_num, col_num) = dg_table(row_num, col_num)

        Else
            Utilities.ShowMinMaxMsg(CStr(Language("PP_Message5")), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        End If
    End Sub

End Class
